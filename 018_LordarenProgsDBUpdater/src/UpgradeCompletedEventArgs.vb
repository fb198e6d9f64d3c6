' Carries the unique ID and new version of a database after an upgrade. FMain reads both to update
' its version dictionary. DebuggerStepThrough makes the debugger step over its members.
Imports GallaTor.Data

<System.Diagnostics.DebuggerStepThrough()> _
Public NotInheritable Class UpgradeCompletedEventArgs
    Inherits EventArgs

    Private _DatabaseUniqueID As String
    Private _NewVersion As DBVersion

    Public Sub New(dbUid As String, newVers As DBVersion)
        _DatabaseUniqueID = dbUid
        _NewVersion = newVers
    End Sub

#Region "Propriétés"
    Public ReadOnly Property DatabaseUniqueID As String
        Get
            Return _DatabaseUniqueID
        End Get
    End Property
    Public ReadOnly Property NewVersion As DBVersion
        Get
            Return _NewVersion
        End Get
    End Property
#End Region

End Class
