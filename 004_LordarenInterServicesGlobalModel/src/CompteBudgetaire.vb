''' <summary>
''' Same fields as CompteAnalytique, with NumCompte kept as text for the same reason.
''' CodeComptabilite is a String, the same type as Comptabilite.IdComptabilite.
''' </summary>
Public Class CompteBudgetaire
    ''' <summary>
    ''' Identifiant du compte budgétaire
    ''' </summary>
    ''' <remarks>Clé primaire</remarks>
    Public Property IdCompteBudgetaire As Integer

    ''' <summary>
    ''' Identifiant de la comptabilité à laquelle est rattachée la prestation
    ''' </summary>
    Public Property CodeComptabilite As String

    ''' <summary>
    ''' Numéro du compte
    ''' </summary>
    Public Property NumCompte As String

    ''' <summary>
    ''' Libellé du compte
    ''' </summary>
    Public Property Libelle As String

    ''' <summary>
    ''' Date de début de validité
    ''' </summary>
    Public Property DateDebValidite As Date

    ''' <summary>
    ''' Date de fin de validité
    ''' </summary>
    Public Property DateFinValidite As Date
End Class
