Imports GallaTor.Config
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.Core.Data
Imports Lordaren.InterServices.Data
Imports Lordaren.Progs.Objets.Security

''' <summary>
''' The upgrade chain of the INTER_SERVICES database, read through InterServicesDataUpgrader's own
''' LoadUpdater; no server is reached (the workers only build their connection strings).
''' </summary>
' Sets LordarenSqlServerWorker.Contexte for the process, as the MajIC starts do.
<Collection("MajIC")>
Public Class InterServicesUpgradeTests

    Private Shared ReadOnly _Upgrader As InterServicesDataUpgrader

    Shared Sub New()
        LordarenSqlServerWorker.Contexte = ContexteExecutionBuilder.GetContexte(SiteExecProg.Home, ModeExecProg.NORMAL, False, False)
        _Upgrader = New InterServicesDataUpgrader(LordarenDatabases.InterServices, New DBVersionDictionary())
    End Sub

    Private Shared Function StepFrom(version As Integer) As BaseSqlServerUpdater
        Return LoadStep(_Upgrader, version)
    End Function

    Private Const NonPublic As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic

    <Fact>
    Public Sub EachVersionGetsItsOwnStepToTheNextUpToTheCheckersVersion()
        Dim required As Integer = New InterServicesDataChecker().RequiredVersion
        Assert.Equal(186, required)

        For version As Integer = 0 To required - 1
            Dim updater As BaseSqlServerUpdater = StepFrom(version)

            Assert.Equal(version, updater.VersionFrom)
            Assert.Equal(version + 1, updater.VersionTo)
            ' Each step is its own class, named after its versions; 7, 11, 16 and 18 change no schema.
            If {7, 11, 16, 18}.Contains(version) Then
                Assert.Equal("SimpleVersionUpdater", updater.GetType().Name)
            Else
                Assert.Equal(String.Format("Version{0:0000}To{1:0000}Updater", version, version + 1), updater.GetType().Name)
            End If

            ' Two steps wait for the EDE databases: 157 -> 158 for belterex at 107, 169 -> 170 for EDE at 76.
            Select Case version
                Case 157
                    Assert.Equal(107, updater.NeighborDbRequirements.Single(Function(r) r.Key = LordarenDatabases.EdeSchemaBelterex).Value.Value)
                Case 169
                    Assert.Equal(76, updater.NeighborDbRequirements.Single(Function(r) r.Key = LordarenDatabases.EdeSchemaPasBelterex).Value.Value)
                Case Else
                    Assert.Empty(updater.NeighborDbRequirements)
            End Select
        Next

        Assert.Throws(Of InvalidOperationException)(Function() StepFrom(required))
    End Sub

    <Fact>
    Public Sub Step40To41AddsTheClosingDateOfAtmSlipsThatHoldRowsAndKeepsItRequired()
        Dim queued As List(Of String) = FilledSql(StepFrom(40))

        ' Slips written at version 40 already sit in the table: the column goes in nullable, is
        ' filled, then made NOT NULL, since BordereauAtm reads it with CDate.
        Dim add As Integer = queued.FindIndex(Function(s) s.Contains("FAC_BORDEREAU_ATM ADD DtClotureCompte"))
        Assert.True(add >= 0)
        Assert.EndsWith(" NULL;", queued(add))
        Assert.DoesNotContain("NOT NULL", queued(add))
        Dim fill As Integer = queued.FindIndex(Function(s) s.StartsWith("UPDATE dbo.FAC_BORDEREAU_ATM SET DtClotureCompte="))
        Dim required As Integer = queued.FindIndex(Function(s) s = "ALTER TABLE dbo.FAC_BORDEREAU_ATM ALTER COLUMN DtClotureCompte Datetime NOT NULL;")
        Assert.True(add < fill AndAlso fill < required)
    End Sub

    <Fact>
    Public Sub Step10To11DropsTheTypeCotisationIndexBeforeCreatingItAgain()
        Dim queued As List(Of String) = FilledSql(StepFrom(10))

        ' A version 10 database that already has the index would otherwise stop the step at the CREATE.
        Dim create As Integer = queued.FindIndex(Function(s) s.StartsWith("CREATE NONCLUSTERED INDEX FAC_TYPE_COTISATION_uq "))
        Dim drop As Integer = queued.FindIndex(Function(s) s.Contains("DROP INDEX FAC_TYPE_COTISATION_uq ON dbo.FAC_TYPE_COTISATION;"))
        Assert.True(create >= 0)
        Assert.InRange(drop, 0, create - 1)
    End Sub

    <Fact>
    Public Sub Step26To27AddsTheServiceNameAsWideAsTheProcedureTakesIt()
        Dim sql As String = String.Join(vbLf, FilledSql(StepFrom(26)))

        ' A 40-character service name passes the procedure's parameter; the column must hold it too.
        Dim column As String = Text.RegularExpressions.Regex.Match(sql, "ADD NomService (varchar\(\d+\))").Groups(1).Value
        Dim parameter As String = Text.RegularExpressions.Regex.Match(sql, "@NomService (varchar\(\d+\))").Groups(1).Value
        Assert.Equal("varchar(50)", parameter)
        Assert.Equal(parameter, column)
    End Sub

    <Fact>
    Public Sub AddressSyncProceduresTakeTheCountryLabelNoWiderThanItsColumn()
        ' A label the parameter takes but the column cannot hold would stop the whole address row.
        For Each version As Integer In {124, 136, 137, 139}
            Dim sql As String = String.Join(vbLf, FilledSql(StepFrom(version)))
            Dim column As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(sql, "[^@\w]\w+PaysLibelle (varchar\(\d+\))")
            Dim parameters As Text.RegularExpressions.MatchCollection = Text.RegularExpressions.Regex.Matches(sql, "@\w+PaysLibelle (varchar\(\d+\))")

            Assert.Equal("varchar(38)", column.Groups(1).Value)
            Assert.Equal(If(version = 139, 3, 1), parameters.Count)
            For Each parameter As Text.RegularExpressions.Match In parameters
                Assert.Equal(column.Groups(1).Value, parameter.Groups(1).Value)
            Next
        Next
    End Sub

    <Fact>
    Public Sub SyncedPlacesAndRentalsMayHaveNoCodeOrEstablishmentMoreThanOnce()
        ' A second place without identification code, or rental without establishment, is ordinary:
        ' the unique index on the nullable column must leave NULLs out.
        Assert.Contains("CREATE UNIQUE NONCLUSTERED INDEX LIEUGEOGRAPHIQUE_uq ON octave.LIEUGEOGRAPHIQUE (LgCodeIdentification) WHERE LgCodeIdentification IS NOT NULL ON [PRIMARY];", FilledSql(StepFrom(136)))
        Assert.Contains("CREATE UNIQUE NONCLUSTERED INDEX LOCATION_uq ON octave.LOCATION (LocEtabId) WHERE LocEtabId IS NOT NULL ON [PRIMARY];", FilledSql(StepFrom(137)))
    End Sub

    <Fact>
    Public Sub Step170WritesOneQualRowForAMuseLedgerWithSeveralOpenPeriods()
        ' A MUSE ledger used by two organisms whose open periods start on different dates gives
        ' two snapshot rows; the QUAL period (ledger, LOGI, 2023-01-01) must be queued only once.
        Dim updater As BaseSqlServerUpdater = StepFrom(170)
        Dim snapshot As New System.Data.DataTable()
        snapshot.Columns.Add("IdComptabilite", GetType(String))
        snapshot.Columns.Add("CodeLogiciel", GetType(String))
        snapshot.Columns.Add("DtDebValidite", GetType(Date))
        snapshot.Columns.Add("DtFinValidite", GetType(Date))
        snapshot.Rows.Add("ALV", "MUSE", New Date(2010, 1, 1), DBNull.Value)
        snapshot.Rows.Add("ALV", "MUSE", New Date(2015, 1, 1), DBNull.Value)

        updater.GetType().GetMethod("Migrate_CodeLogiciel", NonPublic).Invoke(updater, {snapshot, "INSERT INTO dbo.REF_COMPTABILITE_PARAM (CdComptabilite, CdParametre, Valeur, DtDebValidite, DtFinValidite) VALUES ({0}, {1}, {2}, {3}, {4});"})
        Dim texts As List(Of String) = QueuedSql(updater)

        Assert.Equal(2, texts.Where(Function(t) t.Contains("'MUSE'")).Count())
        Assert.Single(texts.Where(Function(t) t.Contains("'ALV', 'LOGI', 'QUAL'")))
    End Sub

    ''' <summary>octave.sp_Sync_SUIVI_MAJ takes its run date as datetime: the command gives it in ISO 8601, read alike by any server.</summary>
    <Fact>
    Public Sub TrackingCommandGivesItsRunDateInIsoFormatOnAFrenchClient()
        Dim previous = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Try
            Dim sql As String = New Lordaren.Bellemex.Objets.SuiviMaj("ACTOR").GetSqlCommand(Lordaren.Bellemex.Process.ModeRechargementBellemex.Complet)
            Assert.Matches("@DateDernierTraitement='\d{4}-\d\d-\d\dT\d\d:\d\d:\d\d\.\d{3}'", sql)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = previous
        End Try
    End Sub

End Class
