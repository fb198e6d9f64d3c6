Imports System.Collections.ObjectModel

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' A list of document models, as given to the screens that choose the document to print.
    ''' </summary>
    Public MustInherit Class BaseModeleEditionCollection(Of T As BaseModeleEdition)
        Inherits Collection(Of T)

        Protected Sub New()
            MyBase.New()
        End Sub

        ''' <summary>The models of <paramref name="queryResult"/>, in its order.</summary>
        Protected Sub New(ByVal queryResult As IEnumerable(Of T))
            MyBase.New()
            If queryResult Is Nothing Then Return
            For Each modele As T In queryResult
                Add(modele)
            Next
        End Sub

    End Class

End Namespace
