''' <summary>
''' Pairs two non-nullable DateTime values, and either reads as DateTime.MinValue until set.
''' </summary>
Public Class PrelAutoEcheance
    Public Property DateEchange As DateTime
    Public Property DateReglement As DateTime
End Class
