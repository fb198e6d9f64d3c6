' Base for lookup tables of RefSigDivers entries keyed by ValParam and loaded for the code a
' subclass passes in. Loading happens in the constructor and again on ReloadFromDatabase, which
' clears first. The code is saved under the key "Code", and deserialization takes entries and code
' from the stream without touching the database.
Namespace Belterex.DictionarySpecialized

<Serializable()> _
Public MustInherit Class BaseSigDictionary
    Inherits Dictionary(Of String, RefSigDivers)

    Private ReadOnly _Code As String

    Protected Sub New(ByVal code As String)
        Me._Code = code
        Me.LoadFromDatabase()
    End Sub

    Protected Sub New( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        MyBase.New(info, context)
        ' This key must match the one written in GetObjectData.
        Me._Code = info.GetString("Code")
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        MyBase.GetObjectData(info, context)
        info.AddValue("Code", Me._Code)
    End Sub

    Private Sub LoadFromDatabase()
        Dim col As RefSigDiversCollection

        col = RefSigDiversCollection.Load(Me._Code)

        For Each item As RefSigDivers In col
            ' Duplicate ValParam values make Add throw ArgumentException and abort the load.
            Me.Add(item.ValParam, item)
        Next
    End Sub

    Public Sub ReloadFromDatabase()
        Me.Clear()
        Me.LoadFromDatabase()
    End Sub

End Class

End Namespace
