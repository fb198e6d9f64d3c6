Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' The elements a publipostage shows (entities to print, documents to remind or waiting for
    ''' an answer); the ones selected (<see cref="BaseEntity.Selected"/>) are printed.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class PublipostageElementCollection(Of T As BaseEntity)
        Inherits BaseEntityCollection(Of T)

        Public Sub New()
            MyBase.New()
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

End Namespace
