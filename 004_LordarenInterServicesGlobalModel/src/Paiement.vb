''' <summary>
''' Carries one record as plain auto-properties with no checks. Its three DateTime fields cannot
''' hold null, so an unset DateValidation or DateConstatIncidentPaiement reads as DateTime.MinValue.
''' </summary>
Public Class Paiement
    Public Property IdPaiement As Integer
    Public Property CodeFacture As Integer
    Public Property DatePaiement As DateTime
    Public Property MontantPaye As Decimal
    Public Property CodeTypePaiement As String
    Public Property DateValidation As DateTime
    Public Property CodeTypeValidation As String
    Public Property CodeBordereau As Integer
    Public Property Detail As String
    Public Property EstAutomatique As Boolean
    Public Property Origine As String
    Public Property DateConstatIncidentPaiement As DateTime
End Class
