' Holds a shared IniFile for local user settings. Initialize must run before PreProduction is read
' or written, otherwise _IniFile is Nothing. Initialize opens the named file, passing whether it
' is missing, then merges DBUpdater.model.ini into it.
Imports GallaTor.Common
Imports GallaTor.Config

Public NotInheritable Class LocalUserSettings
    Private Const _ModelIniFileName As String = "DBUpdater.model.ini"
    Private Shared _IniFile As IniFile

    ''' <summary>
    ''' The private constructor prevents instances; everything is shared.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Sub Initialize(iniFileName As String)
        Dim fileExists As Boolean = System.IO.File.Exists(iniFileName)

        _IniFile = New IniFile(iniFileName, Not fileExists)
        _IniFile.MergeFile(_ModelIniFileName)
        Return
    End Sub

#Region "Proprietes"
    Public Shared Property PreProduction As Boolean
        Get
            ' Reads key PreProd in section Application, with False passed as the fallback.
            Return _IniFile.GetBoolean("Application", "PreProd", False)
        End Get
        Set(value As Boolean)
            _IniFile.SetBoolean("Application", "PreProd", value)
        End Set
    End Property
#End Region

End Class
