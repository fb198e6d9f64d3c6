''' <summary>
''' IdComptabilite is a String, the same type as CodeComptabilite in CompteAnalytique and
''' CompteBudgetaire. Nothing here checks that Libelle and CodeLogiciel are unique or set. Rib, Iban
''' and Bic are plain strings with no format check. An unset DateMajEtatRestes reads as
''' Date.MinValue.
''' </summary>
Public Class Comptabilite
    ''' <summary>
    ''' Identifiant de la table
    ''' </summary>
    ''' <remarks>Clé primaire</remarks>
    Public Property IdComptabilite As String

    ''' <summary>
    ''' Libellé de la comptabilité
    ''' </summary>
    ''' <remarks>Non null, Unique</remarks>
    Public Property Libelle As String

    ''' <summary>
    ''' Code du logiciel
    ''' </summary>
    ''' <remarks>Non null, Unique</remarks>
    Public Property CodeLogiciel As String

    ''' <summary>
    ''' Numéro d'emmetreur Prélèvement Automatique
    ''' </summary>
    Public Property NumEmetteurPrelAuto As String

    ''' <summary>
    ''' Rib Comptable
    ''' </summary>
    Public Property Rib As String

    ''' <summary>
    ''' Iban Comptable
    ''' </summary>
    Public Property Iban As String

    ''' <summary>
    ''' Bic Comptable
    ''' </summary>
    Public Property Bic As String

    ''' <summary>
    ''' Domiciliation Rib
    ''' </summary>
    Public Property DomiciliationRib As String

    ''' <summary>
    ''' Ordre ou l'envoi du chèque
    ''' </summary>
    Public Property OrdreCheque As String

    ''' <summary>
    ''' Date de la dernière mise à jour des états restes
    ''' </summary>
    Public Property DateMajEtatRestes As Date

    ''' <summary>
    ''' Utilisateur de la dernière mise à jour des états restes
    ''' </summary>
    Public Property UserMajEtatRestes As String

End Class
