''' <summary>
''' Holds one record as plain read-write auto-properties with no logic or validation. String fields
''' stay Nothing until assigned, and DateDebValidite and DateFinValidite cannot hold null, so an
''' unset bound reads as DateTime.MinValue.
''' </summary>
Public Class Organisme
    Public Property IdOrganisme As String
    Public Property LibelleCourt As String
    Public Property LibelleLong As String
    Public Property EstExterne As Boolean
    Public Property Denomination As String
    Public Property Adresse1 As String
    Public Property Adresse2 As String
    Public Property CodePostal As String
    Public Property Ville As String
    Public Property Telephone As String
    Public Property Fax As String
    Public Property Mail As String
    Public Property DateDebValidite As DateTime
    Public Property DateFinValidite As DateTime
    Public Property InterlocuteurDefaut67 As String
    Public Property InterlocuteurDefaut68 As String
    Public Property CodeComptabilite As String
    Public Property NomService As String
End Class
