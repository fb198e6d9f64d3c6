Imports System.Reflection
Imports GallaTor.Common
Imports GallaTor.Config
Imports Lordaren.Core.Data
Imports Lordaren.Progs.Data
Imports Lordaren.Progs.Objets.Security

' A refused context is shown in a message box: not run beside the tests that answer the dialogs they open.
<Collection("MajIC")>
Public Class ContexteExecutionBuilderTests

    ''' <summary>
    ''' Each case builds a production and a pre-production context for one site and checks that both
    ''' share the site's root folder, with "Prod" or "PreProd" after it; Unknown gets the same root
    ''' as the CA67 site.
    ''' </summary>
    <Theory>
    <InlineData(SiteExecProg.CA67, "S:\IPG\99 - Deploiement GestIPG\")>
    <InlineData(SiteExecProg.CA68, "S:\IPG\99 - Deploiement GestIPG\")>
    <InlineData(SiteExecProg.VpnCrage, "S:\IPG\99 - Deploiement GestIPG\")>
    <InlineData(SiteExecProg.Gds67, "\\10.67.2.2\Déploiement\gestIPG\")>
    <InlineData(SiteExecProg.Gds68, "\\10.67.2.2\Déploiement\gestIPG\")>
    <InlineData(SiteExecProg.Home, "\\progs.maison.example\ReleasedProgs\")>
    <InlineData(SiteExecProg.Unknown, "S:\IPG\99 - Deploiement GestIPG\")>
    Public Sub EachSiteGetsItsPublicationFolderPerMode(site As SiteExecProg, pubDir As String)
        Dim prod As ContexteExecution = ContexteExecutionBuilder.GetContexte(site, ModeExecProg.NORMAL, False, False)
        ' With ModeExecProg.TESTEUR and the third argument True, the context comes out in
        ' PreProduction mode and runs through the tester app, as the asserts below check.
        Dim preProd As ContexteExecution = ContexteExecutionBuilder.GetContexte(site, ModeExecProg.TESTEUR, True, False)

        ' The mode's suffix is appended straight to the root, so every root listed above ends with
        ' a separator.
        Assert.Equal(pubDir & "Prod", prod.PublicationDirectory)
        Assert.Equal(pubDir & "PreProd", preProd.PublicationDirectory)
        Assert.Equal(site, prod.Site)
        Assert.Equal(ModeExecProg.PreProduction, preProd.Mode)
        Assert.True(preProd.RunningWithAppTesteur)
    End Sub

    <Fact>
    Public Sub OfficeSitesReachTheOldAndNewServersOnTheirPorts()
        ' Gds68 in NORMAL mode expects the old server on a non-default port and the new one on
        ' 1433, the SQL Server default.
        Dim ctx As ContexteExecution = ContexteExecutionBuilder.GetContexte(SiteExecProg.Gds68, ModeExecProg.NORMAL, False, True)

        Assert.Equal(10433, ctx.OldServeurSql.ServerPort)
        Assert.Equal(1433, ctx.NewServeurSql.ServerPort)
        Assert.Equal("concepteur@chambre.example", ctx.MailConcepteur)
    End Sub

    ''' <summary>The workers compare this name with their context's server to know whether to rebuild.</summary>
    <Fact>
    Public Sub SqlWorkerOnAServerWithoutPortGivesThatServerName()
        Dim server As New ServerInformation("SRV-SQL")
        ' ProgsDataWorker is built through its non-public constructor from a connection string for
        ' a server given with no port and the "EDE" database.
        Dim worker = DirectCast(Activator.CreateInstance(GetType(ProgsDataWorker), BindingFlags.Instance Or BindingFlags.NonPublic, Nothing,
                                                         {LordarenSqlServerWorker.BuildConnectionStringFromContext(server, "EDE"), "EDE"}, Nothing), ProgsDataWorker)

        Assert.Equal(server.ServerNameOrIp, worker.ServerNameOrIp)
    End Sub

    <Fact>
    Public Sub UnlistedSiteOrModeGivesNoContext()
        ' 42 matches no listed site or mode: either bad argument gives Nothing, not an exception.
        Assert.Null(ContexteExecutionBuilder.GetContexte(CType(42, SiteExecProg), ModeExecProg.NORMAL, False, False))
        Assert.Null(ContexteExecutionBuilder.GetContexte(SiteExecProg.CA67, CType(42, ModeExecProg), False, False))
    End Sub

End Class
