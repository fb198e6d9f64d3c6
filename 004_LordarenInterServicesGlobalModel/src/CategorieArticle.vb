''' <summary>
''' The key IdCategorie is a String, not a number. Nothing here enforces the Non null remarks, and a
''' new instance holds Nothing in every property.
''' </summary>
Public Class CategorieArticle
    '============================================================
    '   PROPRIETES
    '============================================================
    ''' <summary>
    ''' Identifiant de la catégorie d'article
    ''' </summary>
    ''' <remarks>Clé primaire</remarks>
    Public Property IdCategorie As String

    ''' <summary>
    ''' Organisme
    ''' </summary>
    ''' <remarks>Non null</remarks>
    Public Property CodeOrganisme As String

    ''' <summary>
    ''' Libellé de la catégorie d'article
    ''' </summary>
    ''' <remarks>Non null</remarks>
    Public Property LibCategorie As String

End Class
