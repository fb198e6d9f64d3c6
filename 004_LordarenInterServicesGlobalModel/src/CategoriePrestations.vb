''' <summary>
''' Same fields as CategorieArticle, plus EstTypeSpecial, which stays False unless it is set.
''' </summary>
Public Class CategoriePrestations

    ''' <summary>
    ''' Identifiant de la catégorie d'article
    ''' </summary>
    Public Property IdCategorie As String

    ''' <summary>
    ''' Code organisme
    ''' </summary>
    Public Property CodeOrganisme As String

    ''' <summary>
    ''' Libellé de la catégorie d'article
    ''' </summary>
    Public Property LibCategorie As String

    ''' <summary>
    ''' Si est type spécial
    ''' </summary>
    Public Property EstTypeSpecial As Boolean

End Class
