' Shared lookup of RefBelterexDivers entries for the code "ESPELE". NewInstance creates it once
' under a lock, which makes the base class query and fill it at that moment, and it returns the
' same object on every later call. A deserialized copy is a distinct object that never becomes the
' shared instance.
Namespace Belterex.DictionarySpecialized

<Serializable()> _
Public NotInheritable Class EspeceElementaireDictionary
    Inherits Lordaren.Elevage.Objets.Belterex.DictionarySpecialized.BaseBelterexDiversDictionary

    ''' <summary>
    ''' Nothing until the first NewInstance call, and never reset afterwards.
    ''' </summary>
    Private Shared _Instance As EspeceElementaireDictionary
    Private Shared ReadOnly _Mylock As New Object()

    Private Sub New()
        MyBase.New("ESPELE")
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

    Public Shared Function NewInstance() As EspeceElementaireDictionary
        SyncLock EspeceElementaireDictionary._Mylock
            If (EspeceElementaireDictionary._Instance Is Nothing) Then
                EspeceElementaireDictionary._Instance = New EspeceElementaireDictionary()
            End If

            Return EspeceElementaireDictionary._Instance
        End SyncLock
    End Function

End Class

End Namespace
