''' <summary>
''' Carries one record as mutable auto-properties with no methods, checks or computed values, so
''' every figure is exactly what the caller assigns. The amount groups (BrutHT/BrutTva/BrutTtc,
''' RemiseHT/RemiseTva/RemiseTtc, NetHT/NetTva/NetTtc) and the payment fields TotalPaye,
''' ResteAPayer, NombrePaiements and DerniereDatePaiement are stored independently. Nothing here
''' keeps them consistent with one another or with NombreArticles. Likewise, setting Annule does not
''' fill DateAnnulation, MotifAnnulation or UserAnnulation. Unassigned Date properties hold
''' Date.MinValue, Decimal and Integer ones hold zero, Boolean holds False and String holds Nothing,
''' so readers must treat those defaults as not set.
''' </summary>
Public Class Facture
    Public Property IdFacture As Integer
    Public Property NumTiers As String
    Public Property Annee As String
    Public Property NumOrdre As Short
    Public Property Civilite As String
    Public Property Nom As String
    Public Property Adresse As String
    Public Property Adresse2 As String
    Public Property CodePostal As String
    Public Property Ville As String

    Public Property CodeOrganisme As String
    Public Property DateCreation As Date
    Public Property UserCreation As String
    Public Property OrigineCreation As String

    Public Property DateMiseFact As Date
    Public Property CodeDemandeFact As Integer
    Public Property DateLimitePaiement As Date

    Public Property Annule As Boolean
    Public Property DateAnnulation As Date
    Public Property MotifAnnulation As String
    Public Property UserAnnulation As String

    Public Property SectCL As String
    Public Property TypeFacture As String
    Public Property CodeCommande As Integer
    Public Property CodeLotPaiements As Integer
    Public Property OrdreLotPaiements As Date
    Public Property CodePrestation As Integer
    Public Property MoisCL As String
    Public Property Observations As String
    Public Property CodePaysTiers As String
    Public Property TypeTiers As Integer
    Public Property CodeComplCotisation As Integer

    Public Property DateValeur As Date
    Public Property Statut As String
    Public Property BrutHT As Decimal
    Public Property BrutTva As Decimal
    Public Property BrutTtc As Decimal
    Public Property RemiseHT As Decimal
    Public Property RemiseTva As Decimal
    Public Property RemiseTtc As Decimal
    Public Property NetHT As Decimal
    Public Property NetTva As Decimal
    Public Property NetTtc As Decimal
    Public Property TotalPaye As Decimal
    Public Property ResteAPayer As Decimal
    Public Property NombreArticles As Integer
    Public Property NombrePaiements As Integer
    Public Property DerniereDatePaiement As Date

    Public Property DateRealisationPrestation As Date

    Public Property NumDetenteur As String

    Public Property CodeBordereauAtm As Integer
    Public Property CodeMuseTitre As Integer
    Public Property AjustementSuiteTitre As Decimal
End Class
