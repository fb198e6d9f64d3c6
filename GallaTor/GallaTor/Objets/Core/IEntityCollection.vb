Imports System.ComponentModel

Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Collection liable d'entités métier, quel que soit leur type.
    ''' </summary>
    Public Interface IEntityCollection
        Inherits IBindingList

        ''' <summary>Type des éléments de la collection.</summary>
        ReadOnly Property ItemType As Type
    End Interface

End Namespace
