' Plain property container with no logic of its own.
Option Strict On

Public Class VersionListeCompta
    ''' <summary>
    ''' Byte limits this to 0–255; converting a larger value into it throws OverflowException.
    ''' </summary>
    Public Property NumVersion As Byte
    Public Property DateEditVersion As Date
    Public Property CodeOrganisme As String
    Public Property CodeTypeCotisation As Integer
    Public Property IdVersion As Integer
    Public Property Utilisateur As String
    Public Property Commentaire As String
End Class
