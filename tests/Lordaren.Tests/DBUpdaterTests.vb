Imports System.Drawing
Imports System.Reflection
Imports GallaTor.Config
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.UI.Core
Imports Lordaren.Belterex.Data
Imports Lordaren.Core.Data
Imports Lordaren.Elevage.Data
Imports Lordaren.InterServices.Data
Imports Lordaren.Progs.DBUpdater
Imports Lordaren.Progs.Objets.Security

''' <summary>
''' DBUpdater (018): each job as far as it goes without SQL Server, then the rules of its panels and
''' of its three upgraders. FMain reads the three databases as it is built, so its jobs are reached
''' through its panels (CtlDatabaseStatus); the upgraders' steps are the real ones, on databases
''' whose version the test sets (no server is reached: the workers only build their connection strings).
''' The panels show their messages through UserMessage, whose channels MajICTests also sets: the
''' two classes run one after the other.
''' </summary>
<Collection("MajIC")>
Public Class DBUpdaterTests

    Private Shared ReadOnly Contexte As ContexteExecution = ContexteFor()
    Private Shared ReadOnly Ede As New EdeDataUpgrader(LordarenDatabases.EdeSchemaPasBelterex, New DBVersionDictionary())
    Private Shared ReadOnly Belterex As New BelterexDataUpgrader(LordarenDatabases.EdeSchemaBelterex, New DBVersionDictionary())
    Private Shared ReadOnly InterServices As New InterServicesDataUpgrader(LordarenDatabases.InterServices, New DBVersionDictionary())

    Private Shared Function ContexteFor() As ContexteExecution
        LordarenSqlServerWorker.Contexte = ContexteExecutionBuilder.GetContexte(SiteExecProg.Home, ModeExecProg.NORMAL, False, False)
        Return LordarenSqlServerWorker.Contexte
    End Function

    ''' <summary>
    ''' The base upgrader over a real upgrader's steps, on a database at a version the test sets.
    ''' </summary>
    Private NotInheritable Class ChainUpgrader : Inherits BaseSqlServerUpgrader(Of BelterexUpgradeTests.FixedVersionWorker, BaseSqlServerUpdater)
        Private ReadOnly _Real As IDatabaseUpgrader
        Public ReadOnly Worker As BelterexUpgradeTests.FixedVersionWorker

        Public Sub New(real As IDatabaseUpgrader, version As Integer, required As Integer, dbDic As DBVersionDictionary)
            Me.New(real, New BelterexUpgradeTests.FixedVersionChecker(version, required), dbDic)
        End Sub

        Private Sub New(real As IDatabaseUpgrader, checker As BelterexUpgradeTests.FixedVersionChecker, dbDic As DBVersionDictionary)
            MyBase.New(real.DatabaseUniqueID, checker.Worker, checker, 3600, dbDic)
            _Real = real
            Worker = checker.Worker
        End Sub

        Public Overrides ReadOnly Property Libelle As String
            Get
                Return _Real.Libelle
            End Get
        End Property

        Protected Overrides Function LoadUpdater(databaseVersion As DBVersion) As BaseSqlServerUpdater
            Return LoadStep(_Real, databaseVersion.Value)
        End Function
    End Class

    ''' <summary>
    ''' An upgrader whose run succeeds or fails as the test says (a step needs SQL Server); a run
    ''' that succeeds brings the database from 100 to the library's 111.
    ''' </summary>
    Private NotInheritable Class ScriptedUpgrader : Implements IDatabaseUpgrader
        Public Succeeds As Boolean
        Public Version As Integer = 100
        Public ReadOnly Runs As New List(Of Boolean)

        Public Event DataProcessingEventOccured As EventHandler(Of DataProcessingEventArgs) Implements IDataProcesssingEvents.DataProcessingEventOccured
        Public Event BeginExecQuery As EventHandler(Of BeginExecQueryEventArgs) Implements IDataQueryExecEvents.BeginExecQuery
        Public Event EndExecQuery As EventHandler(Of EndExecQueryEventArgs) Implements IDataQueryExecEvents.EndExecQuery
        Public Event ExecQueryError As EventHandler(Of ExecQueryErrorEventArgs) Implements IDataQueryExecEvents.ExecQueryError
        Public Event BeginLoadData As EventHandler(Of BeginLoadDataEventArgs) Implements IDataLoading.BeginLoadData
        Public Event DataLoading As EventHandler(Of DataLoadingEventArgs) Implements IDataLoading.DataLoading
        Public Event EndLoadData As EventHandler(Of EndLoadDataEventArgs) Implements IDataLoading.EndLoadData
        Public ReadOnly Property IsExecutingQuery As Boolean Implements IDataQueryExecEvents.IsExecutingQuery
        Public ReadOnly Property IsDataLoading As Boolean Implements IDataLoading.IsDataLoading
        Public ReadOnly Property DatabaseUniqueID As String = "EDE" Implements IDatabaseUpgrader.DatabaseUniqueID
        Public ReadOnly Property Libelle As String = "Base EDE" Implements IDatabaseUpgrader.Libelle
        Public ReadOnly Property LibelleCurrentLibraryVersion As String = "Version 111" Implements IDatabaseUpgrader.LibelleCurrentLibraryVersion
        Public ReadOnly Property LibelleNeighborDbRequirements As String = String.Empty Implements IDatabaseUpgrader.LibelleNeighborDbRequirements
        Public ReadOnly Property SupportsModuleCheck As Boolean Implements IDatabaseUpgrader.SupportsModuleCheck
        Public ReadOnly Property ModuleCheckOkText As String = String.Empty Implements IDatabaseUpgrader.ModuleCheckOkText
        Public ReadOnly Property ModuleCheckErrorText As String = String.Empty Implements IDatabaseUpgrader.ModuleCheckErrorText

        Public ReadOnly Property CurrentDatabaseVersion As DBVersion Implements IDatabaseUpgrader.CurrentDatabaseVersion
            Get
                Return New DBVersion(Version)
            End Get
        End Property

        Public ReadOnly Property LibelleCurrentDatabaseVersion As String Implements IDatabaseUpgrader.LibelleCurrentDatabaseVersion
            Get
                Return "Version " & Version
            End Get
        End Property

        Public ReadOnly Property NeedUpdate As Boolean Implements IDatabaseUpgrader.NeedUpdate, IDatabaseUpgrader.CanRunUpdate
            Get
                Return Version < 111
            End Get
        End Property

        Public ReadOnly Property Action As String Implements IDatabaseUpgrader.Action
            Get
                Return If(NeedUpdate, "Mise à jour", "Base à jour.")
            End Get
        End Property

        Public Function UpdateDatabase(testOnly As Boolean) As Boolean Implements IDatabaseUpgrader.UpdateDatabase
            Runs.Add(testOnly)
            If Succeeds AndAlso Not testOnly Then Version = 111
            Return Succeeds
        End Function

        Public Sub CheckModules() Implements IDatabaseUpgrader.CheckModules
        End Sub
    End Class

    ''' <summary>Keeps "kind: title" of each message the program shows.</summary>
    Private NotInheritable Class Shown : Inherits List(Of String) : Implements IUserMessageDisplay
        Public Sub ShowMessage(kind As UserMessageKind, title As String, message As String) Implements IUserMessageDisplay.ShowMessage
            Add(kind.ToString() & ": " & title)
        End Sub

        Public Function AskQuestion(type As MessageQuestionType, title As String, message As String) As UserMessageResponse Implements IUserMessageDisplay.AskQuestion
            Return UserMessageResponse.No
        End Function

        Public Sub ShowException(ex As Exception) Implements IUserMessageDisplay.ShowException
            Add(ex.Message)
        End Sub
    End Class

    Private Shared Function Capture() As Shown
        Dim messages As New Shown()
        UserMessage.Initialize(messages, messages, messages, messages, messages)
        Return messages
    End Function

    Private Shared Function Filter(upgrader As Object, moduleName As String) As Boolean
        Dim method As MethodInfo = upgrader.GetType().GetMethod("FilterSqlCheckCommands", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return CBool(method.Invoke(upgrader, {New SqlCheckCommand(moduleName)}))
    End Function

#Region "Jobs"

    ''' <summary>
    ''' Each panel shows its database's version, the library's version and the action; the update
    ''' buttons are open only when a step can run now.
    ''' </summary>
    <Theory>
    <InlineData(100, "Version 100", "Mise à jour de la version 100 vers la version 111.", True, True)>
    <InlineData(106, "Version 106", "Mise à jour de la version 106 vers la version 111 : en attente d'une autre base.", True, False)>
    <InlineData(111, "Version 111", "Base à jour.", False, False)>
    <InlineData(112, "Version 112", "Base plus récente que le programme : aucune mise à jour.", False, False)>
    <InlineData(-1, "Version illisible", "Base injoignable : aucune mise à jour possible.", False, False)>
    Public Sub PanelShowsTheVersionsAndTheActionNeeded(version As Integer, shown As String, action As String, needUpdate As Boolean, canRun As Boolean)
        Dim upgrader As New ChainUpgrader(Belterex, Math.Max(version, 0), 111, New DBVersionDictionary())
        If version < 0 Then upgrader.Worker.Version = Nothing

        Using panel As New CtlDatabaseStatus(upgrader)
            Assert.Equal("Base EDE - Schéma 'belterex'", panel.grpDatabase.Text)
            Assert.Equal(shown, panel.txtVersionActuelle.Text)
            Assert.Equal("Version 111", panel.txtVersionDLL.Text)
            Assert.Equal(action, panel.txtAction.Text)
            Assert.Equal(If(needUpdate, Color.MistyRose, Color.Honeydew), panel.txtAction.TextBackColor)
            Assert.Equal({canRun, canRun}, {panel.btnTestUpdate.Enabled, panel.btnUpdate.Enabled})
            ' 106 -> 107 waits for INTER_SERVICES at 157, which the (empty) dictionary doesn't give.
            Assert.Equal(version = 106, panel.lblConditions.Text.Contains("INTER_SERVICES en version 157"))
        End Using
    End Sub

    <Fact>
    Public Sub TestingAnUpgradeRunsItInTestModeAndSaysHowItWent()
        Dim messages As Shown = Capture()
        Dim upgrader As New ScriptedUpgrader With {.Succeeds = True}
        Using panel As New CtlDatabaseStatus(upgrader)
            AddHandler panel.UpgradeCompleted, Sub(sender, e) Assert.Fail("A test is no upgrade.")
            panel.btnTestUpdate.PerformClick()
            upgrader.Succeeds = False
            panel.btnTestUpdate.PerformClick()
        End Using

        Assert.Equal({True, True}, upgrader.Runs)
        Assert.Equal({"Information: Test OK !", "Warning: Test KO !"}, messages)
    End Sub

    ''' <summary>
    ''' A run that succeeds refreshes its panel and then tells the new version, which FMain writes
    ''' into the versions every panel reads; a run that fails says so and tells nothing.
    ''' </summary>
    <Fact>
    Public Sub RunningAnUpgradeRefreshesThePanelAndTellsTheNewVersion()
        Dim messages As Shown = Capture()
        Dim upgrader As New ScriptedUpgrader()
        Dim told As New List(Of String)
        Using panel As New CtlDatabaseStatus(upgrader)
            AddHandler panel.UpgradeCompleted, Sub(sender, e) told.Add(e.DatabaseUniqueID & " " & e.NewVersion.ToString() & " " & panel.txtAction.Text)

            panel.btnUpdate.PerformClick()
            Assert.Equal({"Critical: Erreur de mise à jour !"}, messages)
            Assert.Empty(told)
            Assert.Equal("Version 100", panel.txtVersionActuelle.Text)

            upgrader.Succeeds = True
            panel.btnUpdate.PerformClick()
            Assert.Equal({"EDE 111 Base à jour."}, told)
            Assert.False(panel.btnUpdate.Enabled)
        End Using
        Assert.Equal({False, False}, upgrader.Runs)
    End Sub

    <Fact>
    Public Sub TestingTheModulesShowsWhatTheCheckFound()
        ' The database can't be read here: the panel says the modules could not be listed.
        Using panel As New CtlDatabaseStatus(New ChainUpgrader(InterServices, 186, 186, New DBVersionDictionary()))
            Assert.True(panel.btnTestStoredModules.Enabled)
            panel.btnTestStoredModules.PerformClick()

            Assert.Equal(String.Empty, panel.lblModulesOK.Text)
            Assert.Equal("La liste des modules n'a pas pu être lue.", panel.lblModulesError.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SynchronisingTheRightTypesDeclaresTheRightTheStartChecks()
        Dim app As New LordarenApplication With {.CodeApplication = "DBUPDATER"}
        Dim updater As New DBUpdaterDroitUpdater(New LordarenUser(app, Contexte))
        Dim getDroit As MethodInfo = GetType(BaseTypeDroitUpdater).GetMethod("GetDroit", BindingFlags.Instance Or BindingFlags.NonPublic)

        ' Programme lets in only users granted MAIN; the synchronisation writes it for DBUpdater.
        Dim main As TypeDroit = CType(getDroit.Invoke(updater, {BaseTypeDroitUpdater.MAIN}), TypeDroit)
        Assert.Same(app, updater.Application)
        Assert.Same(app, main.Application)
        Assert.Equal("Accès principal au programme", main.Libelle)
        ' A user of another program synchronises nothing of DBUpdater.
        Assert.Null(New DBUpdaterDroitUpdater(New LordarenUser(New LordarenApplication With {.CodeApplication = "MAJ_IC"}, Contexte)).Application)
    End Sub

#End Region

#Region "Rules"

    ''' <summary>
    ''' The module check of the EDE database is split between its two panels by the 'belterex'
    ''' prefix: each module is checked by exactly one; INTER_SERVICES checks all of its own.
    ''' </summary>
    <Fact>
    Public Sub EachEdeModuleIsCheckedByOneOfItsTwoPanels()
        For Each name As String In {"belterex.sp_get_Cheptel", "BELTEREX.vw_Animaux", "ede.sp_get_MANELV_SECTION", "dbo.fn_belterex"}
            Dim byBelterex As Boolean = Filter(Belterex, name)
            Assert.Equal(name.StartsWith("belterex", StringComparison.OrdinalIgnoreCase), byBelterex)
            Assert.NotEqual(byBelterex, Filter(Ede, name))
            Assert.True(Filter(InterServices, name))
        Next
    End Sub

    ''' <summary>
    ''' Each run goes on until a step waits for another database; then FMain gives every panel the
    ''' new version. From EDE 70, belterex 100 and INTER_SERVICES 150, always running the first
    ''' panel that can run (FMain's order), the three databases get up to date in this order:
    ''' belterex 106 -> 107 waits for INTER_SERVICES 157, 157 -> 158 waits for belterex 107 and
    ''' 169 -> 170 for EDE 76.
    ''' </summary>
    <Fact>
    Public Sub TheThreeDatabasesGetUpToDateInTurn()
        Dim reals As IDatabaseUpgrader() = {Ede, Belterex, InterServices}
        Dim required As Integer() = {New EdeDataChecker().RequiredVersion, 111, 186}
        Dim versions As Integer() = {70, 100, 150}
        Dim runs As New List(Of String)

        Do
            Dim dbDic As New DBVersionDictionary()
            For i As Integer = 0 To 2
                dbDic.Add(reals(i).DatabaseUniqueID, New DBVersion(versions(i)))
            Next
            Dim run As Integer = Enumerable.Range(0, 3).Where(Function(i) New ChainUpgrader(reals(i), versions(i), required(i), dbDic).CanRunUpdate).DefaultIfEmpty(-1).First()
            If run < 0 Then Exit Do

            While New ChainUpgrader(reals(run), versions(run), required(run), dbDic).CanRunUpdate
                versions(run) += 1
            End While
            runs.Add(reals(run).DatabaseUniqueID & " " & versions(run))
        Loop

        Assert.Equal({"EDE " & required(0), "EDE_BELTEREX 106", "INTER_SERVICES 157", "EDE_BELTEREX 111", "INTER_SERVICES 186"}, runs)
    End Sub

#End Region

End Class
