''' <summary>
''' Pairs an integer identifier with a text label, with no logic or validation.
''' </summary>
Public Class FacTypeEdition
    Public Property IdEdition As Integer
    Public Property Libelle As String
End Class
