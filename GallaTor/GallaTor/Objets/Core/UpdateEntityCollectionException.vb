Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' A change made on an entity cannot be reported in a collection: the element to replace or
    ''' remove is not in it.
    ''' </summary>
    <Serializable()>
    Public Class UpdateEntityCollectionException(Of T As BaseEntity)
        Inherits Exception

        Public Sub New(ByVal element As T, ByVal action As ActionRealiseSurObjet)
            MyBase.New(String.Format(Globalization.CultureInfo.CurrentCulture, "L'élément {0} n'est pas dans la liste : l'action '{1}' ne peut y être reportée.", element, action))
        End Sub

    End Class

End Namespace
