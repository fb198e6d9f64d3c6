''' <summary>
''' Holds one invoice batch as passed between layers; no property checks its value. Date is a value
''' type, so an unset DateValidation, DateEnvoiFichierCompta or DateEncaisCompta reads as
''' Date.MinValue, never Nothing. NumOrdre is Int16, capped at 32767, while BordereauAtm.NumOrdre is
''' a Byte capped at 255. AnneeCompta is text, so years compare as strings. MontantTotal is Decimal,
''' so cents add up without binary rounding.
''' </summary>
Public Class Bordereau

    ''' <summary>
    ''' Identifiant du bordereau
    ''' </summary>
    ''' <remarks>Clé primaire</remarks>
    Public Property IdBordereau As Integer

    ''' <summary>
    ''' Année du bordereau
    ''' </summary>
    Public Property AnneeCompta As String

    ''' <summary>
    ''' Numéro d'ordre du bordereau
    ''' </summary>
    Public Property NumOrdre As Int16

    ''' <summary>
    ''' Type de bordereau
    ''' </summary>
    ''' <remarks>Format (F=Facturation)</remarks>
    Public Property TypeBordereau As String

    ''' <summary>
    ''' Date d'émission
    ''' </summary>
    Public Property DateEmission As Date

    ''' <summary>
    ''' Date de validation du bordereau
    ''' </summary>
    Public Property DateValidation As Date

    ''' <summary>
    ''' Code Organisme
    ''' </summary>
    Public Property CodeOrganisme As String

    ''' <summary>
    ''' Code du type de cotisation
    ''' </summary>
    Public Property CodeTypeCotisation As Integer

    ''' <summary>
    ''' Code du bordereau atm
    ''' </summary>
    Public Property CodeBordereauAtm As Integer

    ''' <summary>
    ''' Mode de tri
    ''' </summary>
    Public Property ModeTri As String

    ''' <summary>
    ''' Date d'envoi du fichier de comptabilité
    ''' </summary>
    Public Property DateEnvoiFichierCompta As Date

    ''' <summary>
    ''' Utilisateur d'envoi du fichier de comptabilité
    ''' </summary>
    Public Property UserEnvoiFichierCompta As String

    ''' <summary>
    ''' Montant total du bordereau
    ''' </summary>
    Public Property MontantTotal As Decimal

    ''' <summary>
    ''' Nombre de paiements
    ''' </summary>
    Public Property NombrePaiements As Int32

    ''' <summary>
    ''' Nombre de renseignements remplis
    ''' </summary>
    Public Property NombreTitresRenseignes As Int32

    ''' <summary>
    ''' Indiquer si les titres sont complets
    ''' </summary>
    Public Property TitresCompletes As Boolean

    ''' <summary>
    ''' Date d'encaisement par le compta
    ''' </summary>
    Public Property DateEncaisCompta As Date

    ''' <summary>
    ''' Utilisateur d'encaisement par le compta
    ''' </summary>
    Public Property UserEncaisCompta As String
End Class
