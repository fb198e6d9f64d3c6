Imports System.IO
Imports GallaTor.Config
Imports GallaTor.Update
Imports Lordaren.Core.Update
Imports Lordaren.Progs.Objets.Security

Public Class UpdateCheckerTests

    ''' <summary>
    ''' Only the site and the publication folder vary between cases; the program name and the
    ''' execution mode are fixed.
    ''' </summary>
    Private Shared Function Checker(site As SiteExecProg, publication As String) As LordarenUpdateChecker
        Dim ctx As ContexteExecution = ContexteExecutionBuilder.GetContexte(site, ModeExecProg.NORMAL, False, False)
        Return New LordarenUpdateChecker("GestIpg", New DirectoryInfo(publication), Nothing, ctx)
    End Function

    <Fact>
    Public Sub NoPublicationOrSameFilesLetsTheProgramGoOn()
        ' A fresh name under the temp folder that is never created, so there is no publication.
        Dim missing As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim appDir As String = AppDomain.CurrentDomain.BaseDirectory

        Assert.Equal(UpdateCheckerAction.Continue, Checker(SiteExecProg.CA67, missing).Check(Nothing))
        ' The publication is the program's own folder, so its files match those running and there
        ' is nothing to update.
        Assert.Equal(UpdateCheckerAction.Continue, Checker(SiteExecProg.CA67, appDir).Check(New FileInfo(Path.Combine(appDir, "GestIpg_Update.zip"))))
    End Sub

    <Fact>
    Public Sub NewerPublicationIsOfferedOnCA68AndForcedElsewhere()
        Dim publication As DirectoryInfo = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")))
        Try
            ' The publication's Lordaren.dll differs from the running one, which is what makes an
            ' update pending.
            File.WriteAllText(Path.Combine(publication.FullName, "Lordaren.dll"), "nouvelle version")

            ' On CA68 the user is asked, and no one answers yes here: the update is refused.
            Assert.Equal(UpdateCheckerAction.Refuse, Checker(SiteExecProg.CA68, publication.FullName).Check(Nothing))
            ' Elsewhere the update is forced, but without CBUpdate.exe it can't be installed.
            Assert.Equal(UpdateCheckerAction.Cancel, Checker(SiteExecProg.CA67, publication.FullName).Check(Nothing))
        Finally
            ' Recursive, so the written file goes with the folder.
            publication.Delete(True)
        End Try
    End Sub

End Class
