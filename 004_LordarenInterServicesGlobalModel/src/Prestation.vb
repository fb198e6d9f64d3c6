''' <summary>
''' Holds one record as plain auto-properties without validation. TauxRemisePrelAuto is a Decimal,
''' so it keeps exact decimal digits, and unset booleans, dates and the rate read as False,
''' DateTime.MinValue and zero.
''' </summary>
Public Class Prestation
    Public Property IdPrestation As Integer
    Public Property CodePrestation As String
    Public Property CodeOrganisme As String
    Public Property CodeCategorie As String
    Public Property LibPrestation As String
    Public Property LibForPrint As String
    Public Property CodeInterlocuteur67 As String
    Public Property CodeInterlocuteur68 As String
    Public Property DateDebValidite As DateTime
    Public Property DateFinValidite As DateTime
    Public Property TypeSpecial As String
    Public Property TauxRemisePrelAuto As Decimal
    Public Property EstIpgCpbBovins As Boolean
    Public Property EstIpgOvins As Boolean
End Class
