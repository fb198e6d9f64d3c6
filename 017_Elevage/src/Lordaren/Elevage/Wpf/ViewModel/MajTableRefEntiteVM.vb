' Plain data holder without change notification, carrying the DepartementPorc and
' DepartementVolaille references and a SequenceVolaille string.
Option Explicit On
Option Strict On

Imports GallaTor.Objets.References

Namespace Lordaren.Elevage.Wpf.ViewModel
    Public Class MajTableRefEntiteVM
        Public Property DepartementPorc As Departement
        Public Property DepartementVolaille As Departement
        Public Property SequenceVolaille As String
    End Class
End Namespace
