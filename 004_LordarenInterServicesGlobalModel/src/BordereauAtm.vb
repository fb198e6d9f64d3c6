''' <summary>
''' NumOrdre is a Byte, so values run from 0 to 255, and converting 256 into it throws
''' OverflowException. Unset DateCreation, DateValidation and DateClotureCompte read as
''' Date.MinValue, never Nothing.
''' </summary>
Public Class BordereauAtm
    ''' <summary>
    ''' Identifiant du bordereau atm
    ''' </summary>
    ''' <remarks>Clé primaire</remarks>
    Public Property IdBordereauAtm As Integer

    ''' <summary>
    ''' Code Organisme
    ''' </summary>
    Public Property CodeOrganisme As String

    ''' <summary>
    ''' Année du bordereau
    ''' </summary>
    Public Property AnneeCompta As String

    ''' <summary>
    ''' Numéro d'ordre du bordereau atm
    ''' </summary>
    Public Property NumOrdre As Byte

    ''' <summary>
    ''' Date de création
    ''' </summary>
    Public Property DateCreation As Date

    ''' <summary>
    ''' Date de validation
    ''' </summary>
    Public Property DateValidation As Date

    ''' <summary>
    ''' Description du bordereau
    ''' </summary>
    Public Property Description As String

    ''' <summary>
    ''' Date de clôture du compte
    ''' </summary>
    Public Property DateClotureCompte As Date

End Class
