''' <summary>
''' Holds one lot's integer key, codes, String year, Short lot number, creation date and free text,
''' with no logic or validation.
''' </summary>
Public Class LotCommande
    Public Property IdLotCommande As Integer
    Public Property CodeOrganisme As String
    Public Property Annee As String
    Public Property NumLot As Short
    Public Property DateCreation As Date
    Public Property RefExterne As String
    Public Property Commentaire As String
    Public Property CodeCategoriePrestation As String
End Class
