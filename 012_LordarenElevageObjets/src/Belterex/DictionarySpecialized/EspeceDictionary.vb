' Lazily created single instance of a BaseSigDictionary for the code "COESPE", shared by every
' caller of NewInstance. Construction triggers the database load in the base class, so the first
' NewInstance call queries and later calls return the cached dictionary.
Namespace Belterex.DictionarySpecialized

<Serializable()> _
Public NotInheritable Class EspeceDictionary
    Inherits BaseSigDictionary

    Private Shared _Instance As EspeceDictionary
    Private Shared ReadOnly _Mylock As New Object()

    Private Sub New()
        MyBase.New("COESPE")
    End Sub

    Private Sub New( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        ' Deserialization builds a separate object, which is not stored in _Instance.
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        MyBase.GetObjectData(info, context)
    End Sub

    Public Shared Function NewInstance() As EspeceDictionary
        ' Creation and return happen under the same lock, so two threads arriving at once get the
        ' same object.
        SyncLock EspeceDictionary._Mylock
            If (EspeceDictionary._Instance Is Nothing) Then
                EspeceDictionary._Instance = New EspeceDictionary()
            End If

            Return EspeceDictionary._Instance
        End SyncLock
    End Function

End Class

End Namespace
