''' <summary>
''' Holds one record as auto-properties. MontantUnitHT and TauxTva are Decimal, so amounts stay
''' exact, and CodeCompteBudgetaire and CodeCompteAnalytique are Integer, so unset codes read as
''' zero rather than Nothing.
''' </summary>
Public Class TarifArticle
    Public Property IdTarifArticle As Integer
    Public Property Libelle As String
    Public Property MontantUnitHT As Decimal
    Public Property TauxTva As Decimal
    Public Property DateDebValidite As DateTime
    Public Property DateFinValidite As DateTime
    Public Property CodeCategorie As String
    Public Property CodeOrganisme As String
    Public Property CodeReference As String
    Public Property Remisable As Boolean
    Public Property CodeCompteBudgetaire As Integer
    Public Property CodeCompteAnalytique As Integer
End Class
