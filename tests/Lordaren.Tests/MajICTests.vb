Imports System.Windows.Forms
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.Belterex.Data
Imports Lordaren.Elevage.Objets.MajIC
Imports Lordaren.Elevage.Process.MajIC
Imports Lordaren.Elevage.Winforms.Krypton.Controls.MajIC
Imports Lordaren.Elevage.Winforms.Krypton.Forms.MajIC
Imports Lordaren.Progs.Objets.Security

''' <summary>
''' MajIC (021) and its forms (008): each job as far as it goes without SQL Server. The console
''' loader's start runs first (shared constructor): it sets, from its settings, the host every
''' server is reached on (localhost) and publishes the execution context the other jobs use.
''' </summary>
<Collection("MajIC")>
Public Class MajICTests

    ''' <summary>
    ''' Shared field initialiser: the loader runs once, before the first test of this class, and its
    ''' captured output is reused by the console test rather than run again.
    ''' </summary>
    Private Shared ReadOnly ConsoleDI As String = RunConsole("/P:DI", "/E:exploitation@example.org")

    ''' <summary>
    ''' Both standard output and standard error go into one writer, so messages and errors come back
    ''' as a single string in the order they were written. Finally restores the original writers
    ''' even when Main throws, and the exception still reaches the caller.
    ''' </summary>
    Private Shared Function RunConsole(ParamArray args() As String) As String
        Dim out As New IO.StringWriter
        Dim stdout As IO.TextWriter = Console.Out
        Dim stderr As IO.TextWriter = Console.Error
        Console.SetOut(out)
        Console.SetError(out)
        Try
            Lordaren.Progs.MajIC.Background.Demarrage.Main(args)
        Finally
            Console.SetOut(stdout)
            Console.SetError(stderr)
        End Try
        Return out.ToString()
    End Function

    ''' <summary>Takes the messages the program shows (and answers No to its questions).</summary>
    Friend NotInheritable Class Messages
        Implements IUserMessageDisplay

        ''' <summary>
        ''' Every message, question and exception, in call order. Each is stored as "title |
        ''' message", or "type name | message" for exceptions, so tests match the end or the start
        ''' of the text.
        ''' </summary>
        Public ReadOnly Shown As New List(Of String)

        Public Sub ShowMessage(kind As UserMessageKind, title As String, message As String) Implements IUserMessageDisplay.ShowMessage
            Shown.Add(title & " | " & message)
        End Sub

        ''' <summary>
        ''' Every question is declined, so any step that waits for a confirmation takes its No
        ''' branch.
        ''' </summary>
        Public Function AskQuestion(type As MessageQuestionType, title As String, message As String) As UserMessageResponse Implements IUserMessageDisplay.AskQuestion
            Shown.Add(title & " | " & message)
            Return UserMessageResponse.No
        End Function

        Public Sub ShowException(ex As Exception) Implements IUserMessageDisplay.ShowException
            Shown.Add(ex.GetType().Name & " | " & ex.Message)
        End Sub
    End Class

    ''' <summary>
    ''' Each call makes a new, empty recorder and passes it for all five arguments, so a test sees
    ''' only messages raised after its own call.
    ''' </summary>
    Private Shared Function Capture() As Messages
        Dim m As New Messages
        UserMessage.Initialize(m, m, m, m, m)
        Return m
    End Function

    ''' <summary>
    ''' Runs a job that needs SQL Server as far as it goes: the commands it handed to the worker
    ''' before the SQL client, which cannot open a connection on this machine, stopped it.
    ''' </summary>
    Private Shared Function UntilSqlClient(worker As DBWorker, job As Action) As List(Of String)
        ' Returns the CommandText of each query the worker began, in order. The job must end in a
        ' failure whose text names SqlConnection, thrown either directly or through
        ' Application.ThreadException.
        Dim commands As New List(Of String)
        Dim onBegin As EventHandler(Of BeginExecQueryEventArgs) = Sub(s, e) commands.Add(e.CommandText)
        ' A window's Load reports its failure to Application.ThreadException.
        Dim failure As Exception = Nothing
        Dim onThread As Threading.ThreadExceptionEventHandler = Sub(s, e) failure = e.Exception
        AddHandler worker.BeginExecQuery, onBegin
        AddHandler Application.ThreadException, onThread
        Try
            ' If keeps the thrown exception when there is one. It falls back to the exception the
            ' thread handler caught only when the job returned normally.
            failure = If(Record.Exception(job), failure)
            ' When nothing failed, failure?.ToString() is Nothing and Contains fails on it, so a
            ' job that never reaches the SQL client fails the test.
            Assert.Contains("Microsoft.Data.SqlClient.SqlConnection", failure?.ToString())
        Finally
            ' Application.ThreadException is shared by the process, so leaving onThread attached
            ' would let later windows write into this call's variable.
            RemoveHandler worker.BeginExecQuery, onBegin
            RemoveHandler Application.ThreadException, onThread
        End Try
        Return commands
    End Function

    Private Shared Sub Click(form As Control, name As String)
        ' Searches nested controls and takes the first match. A missing name throws
        ' IndexOutOfRangeException, and a control that is not a Button throws
        ' InvalidCastException.
        CType(form.Controls.Find(name, True)(0), Button).PerformClick()
    End Sub

#Region "Console loader"

    <Fact>
    Public Sub ConsoleLoadReachesTheDatabaseOnThisMachineAndStopsThere()
        ' The EDE check fails on localhost (the RedirectedHost setting), so no load runs and no
        ' report is mailed.
        Assert.Contains("Le serveur 'localhost' ne répond pas sur le port 10433 (base 'EDE')", ConsoleDI)
        Assert.DoesNotContain("Démarrage du traitement", ConsoleDI)

        ' Every server in the published context resolves to localhost, including the SMTP and Muse
        ' servers as well as both SQL servers.
        Dim ctx = CType(GallaTor.Config.ApplicationContext.GetContextValue("MAJIC_CONTEXT"), ContexteExecution)
        Assert.All({ctx.OldServeurSql, ctx.NewServeurSql, ctx.ServeurSmtp, ctx.MuseServeur, ctx.MuseServeurGE, ctx.MuseServeurOld},
                   Sub(s) Assert.Equal("localhost", s.ServerNameOrIp))
    End Sub

    <Fact>
    Public Sub ConsoleLoadNeedsAProgramme()
        ' A switch list without /P, an empty /P value, and no arguments at all each end with a
        ' message in the loader's console output.
        Assert.Contains("Aucun programme n'a été défini par ligne de commande.", RunConsole("/M", "/E:a@example.org"))
        Assert.Contains("Aucun programme n'a été défini par ligne de commande.", RunConsole("/P:"))
        Assert.Contains("Aucun argument de ligne de commande n'a été fourni au programme", RunConsole())
    End Sub

    <Fact>
    Public Sub CommandLineSwitches()
        Dim ligne As New Lordaren.Progs.MajIC.Background.LigneCommande("/P:DI", "/M", "/X:ignored", "/-M", "/E:a@example.org; b@example.org")
        Assert.Equal("DI", ligne.Programme)
        Assert.False(ligne.Message)
        Assert.Equal({"a@example.org", " b@example.org"}, ligne.Courriel)
        Assert.True(ligne.AvecCourriel)

        ' A later /P replaces NX and is trimmed to "DI". /M alone sets Message, and an /E made
        ' only of spaces gives no mail.
        Dim autre As New Lordaren.Progs.MajIC.Background.LigneCommande("/P:NX", "/P:  DI ", "/M", "/E:   ")
        Assert.Equal("DI", autre.Programme)
        Assert.True(autre.Message)
        Assert.False(autre.AvecCourriel)
    End Sub

    <Fact>
    Public Sub LoadReportCountsElementsAndMarksErrors()
        Dim bilan As New BilanTraitement(New RefProgramme With {.IdProgramme = "DI", .Description = "A la demande"})
        ' Before any element is added or the run is ended, the end message reports an error.
        Assert.StartsWith("ERREUR", bilan.MessageFinTraitement)

        Dim ok As New ElementTraite(New Element With {.Titre = "BOVINS"})
        ' Only BOVINS is marked done, with 90 s and 1200 as its arguments. OVINS is never marked,
        ' so it counts as an error: 2 in total, 1 OK, 1 in error.
        ok.ProcessTraitementOk(TimeSpan.FromSeconds(90), 1200)
        bilan.Elements.Add(ok)
        bilan.Elements.Add(New ElementTraite(New Element With {.Titre = "OVINS"}))
        ' The run ends two minutes after the report's own start date.
        bilan.FinTraitement(bilan.DateDebut.AddMinutes(2))

        ' The title joins IdProgramme and Description with " - ".
        Assert.Equal("DI - A la demande", bilan.Titre)
        Assert.Equal({2, 1, 1}, {bilan.NombreTotal, bilan.NombreOk, bilan.NombreErreur})
        Assert.Contains("Nombre d'élément(s) non mis à jour suite à une erreur : 1", bilan.MessageFinTraitement)
        ' The HTML holds one row per element: its title, then OK or ERREUR, each in a bordered
        ' cell.
        Dim html As String = bilan.MessageTableauHtmlElementsTraites
        Assert.Contains("> BOVINS </td><td style=""border-style:solid; border-width:thin""> OK <", html)
        Assert.Contains("> OVINS </td><td style=""border-style:solid; border-width:thin""> ERREUR <", html)
    End Sub

#End Region

#Region "Client: tiles, queue, load"

    <Fact>
    Public Sub TilesShowTheirElementAndAFileTileFirstReadsItsTables()
        Dim title As New Element With {.TypePanel = TypePanel.Titre, .Titre = "BOVINS", .NumColonne = 2, .NumLigne = 3}
        Using tile As New MajICPanel(title) With {.CurrentElement = title, .InfoAffichee = TypeInfoAffiche.NombreEnregristrement}
            Assert.Equal("BOVINS", tile.Controls("LblTitre").Text)
            ' On a title tile, asking to tick the box leaves Ck unticked.
            tile.SetCheckBoxChecked(True)
            Assert.False(CType(tile.Controls("Ck"), CheckBox).Checked)
        End Using

        ' A file tile (and the ticking, select all or none, that need its tables) reads them from EDE.
        Dim commands = UntilSqlClient(BelterexDataWorker.NewInstance(), Sub() Call New MajICPanel(2, 4).Dispose())
        Assert.Equal("progs.sp_getcol_MAJIC_TABLES_Element", commands.Single())
    End Sub

    <Fact>
    Public Sub MajInfocentreFirstReadsTheProgramme()
        Capture()
        Using loader As New InfocentreLoader
            ' Running the "DI" programme first reads the programme's reference, and no other query
            ' reaches the worker before the connection fails.
            Dim commands = UntilSqlClient(BelterexDataWorker.NewInstance(), Sub() loader.TraitementMaj("DI"))
            Assert.Equal("progs.sp_get_MAJIC_PROG_REF", commands.Single())
        End Using
    End Sub

    <Fact>
    Public Sub ProcessSqlFileChecksTheFileThenReplaysItOnEde()
        Dim shown As Messages = Capture()
        ' GetTempFileName creates an empty file, so the path names a real file until Finally
        ' deletes it.
        Dim dump As String = IO.Path.GetTempFileName()
        Try
            Using f As New ProcessSqlFile
                f.Show()
                ' Clicking before any file is chosen only reports that the file is invalid.
                Click(f, "btnTraitement")
                Assert.Contains("Fichier non valide | Le fichier à traiter n'est pas défini ou n'est pas valide !", shown.Shown)

                CType(f.Controls.Find("ctlSqlFile", True)(0), GallaTor.Winforms.Krypton.Controls.LabeledOpenFileTextBox).NomFichier = dump
                ' Once a file is chosen, the same click goes on to the SQL client, and the chosen
                ' file is still in place afterwards.
                UntilSqlClient(BelterexDataWorker.NewInstance(), Sub() Click(f, "btnTraitement"))
                Assert.True(IO.File.Exists(dump))
            End Using
        Finally
            IO.File.Delete(dump)
        End Try
    End Sub

#End Region

#Region "Client: element, table and instruction editing"

    <Fact>
    Public Sub InstructionFormReturnsAValidatedInstruction()
        Dim shown As Messages = Capture()
        Dim updates As New List(Of InstructionUpdatedEventArgs)
        ' The first instruction has no connection type and is refused with one message. The second
        ' is complete and raises InstructionUpdated exactly once, as a creation.
        For Each instruction In {New InstructionSql With {.CodeTable = 4, .Ordre = 1, .CodeConnexion = ConnexionRechargement.NonDefini},
                           New InstructionSql With {.CodeTable = 4, .Ordre = 1, .CodeConnexion = ConnexionRechargement.Ede68, .RequeteSql = "SELECT * FROM BOVIN",
                                              .TimeOutHours = 6}}
            Using f As New MajInstruction(True, instruction, ModeMajObjet.Creation)
                AddHandler f.InstructionUpdated, Sub(s, e) updates.Add(e)
                f.Show()
                Click(f, "Btn_Valider")
            End Using
        Next
        Assert.EndsWith("saisie incomplète | Le type de connexion est obligatoire !", shown.Shown.Single())
        Assert.Equal(ActionRealiseSurObjet.Creation, updates.Single().Action)
        Assert.Equal("SELECT * FROM BOVIN", updates.Single().CurrentInstruction.RequeteSql)

        ' Reopened with False and in Modification mode on the returned instruction, the form keeps
        ' its validate button disabled.
        Using f As New MajInstruction(False, updates.Single().CurrentInstruction, ModeMajObjet.Modification)
            f.Show()
            Assert.False(f.Controls.Find("Btn_Valider", True)(0).Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TableAndElementRulesAndTheTableFormReadsEde()
        Dim shown As Messages = Capture()
        Dim tbl As New Table With {.CodeElement = 7, .TitreTable = "BOVIN", .ModeEffacement = ModeEffacement.EffacementParSql,
                                   .NomTableLocale = "IC_BOVIN", .ProcChargement = "progs.sp_load_BOVIN"}
        ' With EffacementParSql the table stays invalid until SqlEffacement is given.
        Assert.False(tbl.Validate())
        tbl.SqlEffacement = "DELETE FROM IC_BOVIN"
        Assert.True(tbl.Validate())
        ' An element with a column but no line number is invalid. Each failed Validate shows
        ' exactly one message, two in all.
        Assert.False(New Element With {.Titre = "BOVINS", .NumColonne = 1}.Validate())
        Assert.Equal(2, shown.Shown.Count)
        Assert.EndsWith("obligatoire si l'effacement de la table locale est règlé sur 'EffacementParSql' !", shown.Shown(0))
        Assert.EndsWith("Le numéro de ligne est obligatoire !", shown.Shown(1))

        Using f As New MajTable(True)
            ' The form first lists the loading procedures of the EDE database.
            Assert.Contains("'belterex.'", UntilSqlClient(BelterexDataWorker.NewInstance(), Sub() f.LoadTable(tbl, ModeMajObjet.Modification)).Single())
        End Using
    End Sub

#End Region

#Region "Client: main window, users and rights"

    Private Shared Function MajICUser() As LordarenUser
        ' Builds a MAJ_IC user on the context the console start published and makes it the
        ' thread's principal, which the main window shows. The principal stays set after the test.
        Dim user As New LordarenUser(New LordarenApplication With {.CodeApplication = "MAJ_IC", .Nom = "MAJ IC"},
                                     CType(GallaTor.Config.ApplicationContext.GetContextValue("MAJIC_CONTEXT"), ContexteExecution))
        Threading.Thread.CurrentPrincipal = user
        Return user
    End Function

    <Fact>
    Public Sub MainWindowStopsAtReadingItsTilesThenAdministratorModeAndQuit()
        Capture()
        Dim user As LordarenUser = MajICUser()
        Using f As New Lordaren.Progs.MajIC.ClientWinforms.FenetrePrincipale
            ' The task icon carries the application code.
            Assert.Equal("MAJ_IC", f.TaskIcon.Text)
            ' The grid and the administrator's panel are built, then the tiles' tables cannot be read.
            Assert.Equal("progs.sp_getcol_MAJIC_TABLES_Element", UntilSqlClient(BelterexDataWorker.NewInstance(), Sub() f.Show()).Single())
            Assert.Equal(user.Name, f.LblStatut_NomUtilisateur.Text)
            ' The database label shows the redirected host with a leading space.
            Assert.Equal(" localhost", f.LblStatut_BaseDeDonnee.Text)

            ' Administrator mode hides the update button and shows the administrator's panel.
            f.Ck_ModeAdmin.Checked = True
            Assert.False(f.Btn_MAJ.Visible)
            Assert.True(f.Controls("PanelBox_Admin").Visible)
            ' Quitting first empties the user's on-demand queue.
            Assert.Equal("progs.sp_getcol_MAJIC_PROG_ProgrammeUtilisateur",
                         UntilSqlClient(BelterexDataWorker.NewInstance(), Sub() f.Btn_Quitter.PerformClick()).Single())
        End Using
    End Sub

    <Fact>
    Public Sub MainWindowIsGivenBackAfterAnUpdateThatFails()
        Capture()
        MajICUser()
        Using f As New Lordaren.Progs.MajIC.ClientWinforms.FenetrePrincipale
            ' Show is first allowed to fail at reading the tiles, as in the previous test, so the
            ' update click starts from a window that is already shown.
            UntilSqlClient(BelterexDataWorker.NewInstance(), Sub() f.Show())
            ' The update cannot read its programme; its buttons come back, so the window can close.
            UntilSqlClient(BelterexDataWorker.NewInstance(), Sub() f.Btn_MAJ.PerformClick())
            Assert.True(f.Btn_MAJ.Enabled)
            Assert.True(f.Btn_Quitter.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub UsersAndProfilesAreReadFromTheRightsDatabase()
        Capture()
        MajICUser()
        Using f As New Lordaren.Winforms.Krypton.Forms.Security.GestionUsers
            ' Each rights screen sends at least one query to the rights database when shown; the
            ' exact commands are not checked.
            Assert.NotEmpty(UntilSqlClient(Lordaren.Progs.Data.ProgsDataWorker.NewInstance(), Sub() f.Show()))
        End Using
        Using f As New Lordaren.Winforms.Krypton.Forms.Security.GestionProfils
            Assert.NotEmpty(UntilSqlClient(Lordaren.Progs.Data.ProgsDataWorker.NewInstance(), Sub() f.Show()))
        End Using
    End Sub

    <Fact>
    Public Sub RightTypesSynchronisationReadsTheRightsOfMajIC()
        Capture()
        ' The updater is built for the MAJ_IC user set as principal, and UpdateDB queries the
        ' rights database before the SQL client stops it.
        Dim updater As New Lordaren.Progs.MajIC.MajICDroitUpdater(MajICUser())
        Assert.NotEmpty(UntilSqlClient(Lordaren.Progs.Data.ProgsDataWorker.NewInstance(), Sub() updater.UpdateDB()))
    End Sub

#End Region

End Class

''' <summary>The start sets process-wide values (the redirected host, the context): these tests run alone.</summary>
<CollectionDefinition("MajIC", DisableParallelization:=True)>
Public NotInheritable Class MajICCollection
End Class
