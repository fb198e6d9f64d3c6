''' <summary>
''' A new instance has CodeCommande 0, which its remark defines as no order, and TauxRemise 0.
''' Observations starts as Nothing, not ''. NombreElements is Decimal, so a fractional quantity such
''' as 2.5 is kept exactly.
''' </summary>
Public Class CdeArticle

    ''' <summary>
    ''' Identifiant de la ligne d'article à commander
    ''' </summary>
    ''' <remarks>Clé primaire</remarks>
    Public Property IdArticleCommande As Integer

    ''' <summary>
    ''' Identifiant de la commande
    ''' </summary>
    ''' <remarks>Vaut 0 si l'article n'est affecté à aucune commande</remarks>
    Public Property CodeCommande As Integer

    ''' <summary>
    ''' Nombre d'éléments commandés
    ''' </summary>
    ''' <remarks>Non null</remarks>
    Public Property NombreElements As Decimal

    ''' <summary>
    ''' Code du tarif de l'article
    ''' </summary>
    ''' <remarks>Maintenir les données au niveau de la base</remarks>
    Public Property CodeTarifArticle As Integer

    ''' <summary>Observations sur la commande</summary>
    ''' <remarks>Défaut=''</remarks>
    Public Property Observations As String

    ''' <summary>
    ''' Taux de remise
    ''' </summary>
    ''' <remarks>Valeur par défaut 0</remarks>
    Public Property TauxRemise As Decimal

End Class
