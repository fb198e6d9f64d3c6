''' <summary>
''' Start of DBUpdater. Site, mode, test databases and update check come from the program's
''' settings, as does the host on which every server of the context is reached.
''' </summary>
Public Module Demarrage

    ''' <summary>Code of the application in the rights system, as DBUpdaterDroitUpdater names it.</summary>
    Friend Const CodeApplication As String = "DBUPDATER"

    <STAThread>
    Public Sub Main()
        GallaTor.Common.ServerInformation.RedirectedHost = My.Settings.RedirectedHost
        Call New Programme(CodeApplication, False, My.Settings.UseTestDatabases, My.Settings.CheckForUpdate,
                           My.Settings.Site, My.Settings.Mode, Nothing).Run()
    End Sub

End Module
