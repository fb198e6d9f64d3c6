''' <summary>
''' Holds one lot's key, CodeOrganisme, CodeAnnee, Short NumLot, creation and accounting dates,
''' comment and label; unset dates read Date.MinValue.
''' </summary>
Public Class LotPaiements
    Public Property IdLotPaiements As Integer
    Public Property CodeOrganisme As String
    Public Property CodeAnnee As String
    Public Property NumLot As Short
    Public Property DateCreation As Date
    Public Property Commentaire As String
    Public Property DateCompta As Date
    Public Property Libelle As String
End Class
