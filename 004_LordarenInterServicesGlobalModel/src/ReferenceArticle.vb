''' <summary>
''' Holds one record of six string codes and labels plus one Boolean flag that defaults to False.
''' </summary>
Public Class ReferenceArticle
    Public Property IdReference As String
    Public Property CodeCategorie As String
    Public Property CodeOrganisme As String
    Public Property LibReference As String
    Public Property RefFournisseur As String
    Public Property TypeSpecial As String
    Public Property EstArticleCotisation As Boolean
End Class
