''' <summary>
''' NumCompte is a String, so leading zeros are kept: '0612' stays four characters, while an Integer
''' would hold 612. Unset validity dates read as Date.MinValue, which means year 1.
''' </summary>
Public Class CompteAnalytique

    ''' <summary>
    ''' Identifiant du compte analytique
    ''' </summary>
    ''' <remarks>Clé primaire</remarks>
    Public Property IdCompteAnalytique As Integer

    ''' <summary>
    ''' Identifiant de la comptabilité à laquelle est rattachée la prestation
    ''' </summary>
    Public Property CodeComptabilite As String

    ''' <summary>
    ''' Numéro du compte
    ''' </summary>
    ''' <remarks>Numéro de compte analytique</remarks>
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
