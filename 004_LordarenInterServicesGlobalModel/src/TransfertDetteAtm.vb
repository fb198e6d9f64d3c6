''' <summary>
''' Holds one record. NumOrdre is a Byte, so it only holds values from 0 to 255.
''' </summary>
Public Class TransfertDetteAtm
    Public Property IdTransfertDetteAtm As Integer
    Public Property CodeOrganisme As String
    Public Property AnneeCompta As String
    Public Property DateCreation As Date
    Public Property DateValidation As Date
    Public Property Description As String
    Public Property NumOrdre As Byte
End Class
