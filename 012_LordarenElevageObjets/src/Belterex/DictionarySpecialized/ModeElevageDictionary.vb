' Single shared dictionary of RefBelterexDivers entries for the code "MOELEV", loaded from the
' database the first time NewInstance runs. Later calls return that same object, so its entries
' stay as first loaded unless ReloadFromDatabase is called on it.
Namespace Belterex.DictionarySpecialized

<Serializable()> _
Public NotInheritable Class ModeElevageDictionary
    Inherits Lordaren.Elevage.Objets.Belterex.DictionarySpecialized.BaseBelterexDiversDictionary

    Private Shared _Instance As ModeElevageDictionary
    Private Shared ReadOnly _Mylock As New Object()

    Private Sub New()
        MyBase.New("MOELEV")
    End Sub

    Private Sub New( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        MyBase.GetObjectData(info, context)
    End Sub

    Public Shared Function NewInstance() As ModeElevageDictionary
        ' The check and the creation sit inside one SyncLock, so concurrent first callers cannot
        ' each trigger a database load.
        SyncLock ModeElevageDictionary._Mylock
            If (ModeElevageDictionary._Instance Is Nothing) Then
                ModeElevageDictionary._Instance = New ModeElevageDictionary()
            End If

            Return ModeElevageDictionary._Instance
        End SyncLock
    End Function

End Class

End Namespace
