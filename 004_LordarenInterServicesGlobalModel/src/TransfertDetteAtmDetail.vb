''' <summary>
''' Holds one record. CodeTransfertDetteAtm is an Integer, the same type as
''' TransfertDetteAtm.IdTransfertDetteAtm.
''' </summary>
Public Class TransfertDetteAtmDetail
    Public Property IdBordTransDetteAtmDetail As Integer
    Public Property CodeTransfertDetteAtm As Integer
    Public Property CodeAnnee As String
End Class
