' Indexes RefProgramme entities by IdProgramme for lookup by program id. Load fills it from
' RefProgrammeCollection.Load. The constructor adds each entity with Add, so a repeated
' IdProgramme throws ArgumentException, and a Nothing id throws ArgumentNullException.
Option Strict On
Option Explicit On

Namespace MajIC
<Serializable()> _
Public NotInheritable Class RefProgrammeDictionary
    Inherits Dictionary(Of String, RefProgramme)

#Region " Constructors "

    Private Sub New()
        ' Protection du constructeur par défaut
    End Sub

    Public Sub New(ByVal queryResult As IEnumerable(Of RefProgramme))
        If (queryResult Is Nothing) Then
            Throw New ArgumentNullException("queryResult")
        End If
        For Each kvEntity As RefProgramme In queryResult
            ' A Nothing entity in the sequence fails here when its IdProgramme is read.
            Me.Add(kvEntity.IdProgramme, kvEntity)
        Next
    End Sub

#Region " Constructeurs protégés requis pour la sérialisation binaire "

    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

#End Region

#End Region

#Region " Methods "

    Public Shared Function Load() As RefProgrammeDictionary
        Return New RefProgrammeDictionary(RefProgrammeCollection.Load)
    End Function

#End Region

End Class
End Namespace
