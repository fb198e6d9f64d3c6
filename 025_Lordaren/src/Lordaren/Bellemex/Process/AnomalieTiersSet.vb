' Records which third-party identifier and anomaly pairs have already been seen, as strings in a
' HashSet. Both the Add and Contains overloads build the same key from the identifier number and
' the anomaly's integer value. Adding the same pair twice therefore stores it once.
Imports Lordaren.InterServices.Objets

Namespace Lordaren.Bellemex.Process
Public NotInheritable Class AnomalieTiersSet
    Inherits HashSet(Of String)

#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region "HashSet overrides"

    Public Overloads Sub Add(ti As IdentifiantTiers, anomalie As TiersBellemexCheckResultType)

        Dim key = BuildKey(ti, anomalie)
        MyBase.Add(key)

    End Sub

    Public Overloads Function Contains(ti As IdentifiantTiers, anomalie As TiersBellemexCheckResultType) As Boolean

        Dim key = BuildKey(ti, anomalie)
        Return MyBase.Contains(key)

    End Function

#End Region

#Region "private methods"

    Private Shared Function BuildKey(ti As IdentifiantTiers, anomalie As TiersBellemexCheckResultType) As String

        ' A null identifier throws in both Add and Contains.
        If ti Is Nothing Then Throw New ArgumentNullException("ti")

        ' For Numero "A12" and an anomaly whose value is 3, the key is "A12-3".
        Return String.Concat(ti.Numero, "-", CInt(anomalie).ToString())

    End Function

#End Region

End Class
End Namespace
