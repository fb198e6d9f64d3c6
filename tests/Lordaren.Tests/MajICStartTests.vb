Imports GallaTor.Config
Imports Lordaren.Progs.MajIC
Imports Lordaren.Progs.Objets.Security

''' <summary>
''' What MajIC's start asks the rights system for.
''' </summary>
<Collection("MajIC")>
Public Class MajICStartTests

    <Fact>
    Public Sub TheStart_AsksForTheApplicationThatItsRightsUpdaterAnswersTo()
        ' The context is built for Home in NORMAL mode. The user's application code is the one the
        ' client's Demarrage declares, and the updater must resolve an application from that code.
        Dim contexte As ContexteExecution = ContexteExecutionBuilder.GetContexte(SiteExecProg.Home, ModeExecProg.NORMAL, False, False)
        Dim user As New LordarenUser(New LordarenApplication With {.CodeApplication = Lordaren.Progs.MajIC.ClientWinforms.Demarrage.CodeApplication}, contexte)

        Assert.NotNull(New MajICDroitUpdater(user).Application)
    End Sub

End Class
