' Event data that holds the result of CdeArticle.Copy, taken at construction, rather than the
' caller's instance; a null article is rejected.
Namespace Objets.ModeleCommande
Public NotInheritable Class CdeArticleEventArgs
    Inherits EventArgs

    Private _Article As CdeArticle
    Public Sub New(art As CdeArticle)
        ' Ctrl
        If (art Is Nothing) Then Throw New ArgumentNullException("art")
        ' ---
        _Article = art.Copy()
    End Sub
    Public ReadOnly Property Article As CdeArticle
        Get
            Return _Article
        End Get
    End Property
End Class
End Namespace
