''' <summary>
''' Start of DBUpdater. Site, mode, test databases and update check come from the program's
''' settings, as does the host on which every server of the context is reached.
''' </summary>
Public Module Demarrage

    <STAThread>
    Public Sub Main()
        GallaTor.Common.ServerInformation.RedirectedHost = My.Settings.RedirectedHost
        Call New Programme("DBUpdater", False, My.Settings.UseTestDatabases, My.Settings.CheckForUpdate,
                           My.Settings.Site, My.Settings.Mode, Nothing).Run()
    End Sub

End Module
