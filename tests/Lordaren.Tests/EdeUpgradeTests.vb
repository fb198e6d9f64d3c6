Imports GallaTor.Config
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.Core.Data
Imports Lordaren.Elevage.Data
Imports Lordaren.Progs.Objets.Security

''' <summary>
''' The upgrade chain of the EDE database (all but the 'belterex' schema), read through
''' EdeDataUpgrader's own LoadUpdater; no server is reached (the workers only build their
''' connection strings).
''' </summary>
' Sets LordarenSqlServerWorker.Contexte for the process, as the MajIC starts do.
<Collection("MajIC")>
Public Class EdeUpgradeTests

    Private Shared _Ede As EdeDataUpgrader

    Private Shared Function Ede() As EdeDataUpgrader
        If _Ede Is Nothing Then
            LordarenSqlServerWorker.Contexte = ContexteExecutionBuilder.GetContexte(SiteExecProg.Home, ModeExecProg.NORMAL, False, False)
            _Ede = New EdeDataUpgrader(LordarenDatabases.EdeSchemaPasBelterex, New DBVersionDictionary())
        End If
        Return _Ede
    End Function

    Private Shared Function StepFrom(version As Integer) As BaseSqlServerUpdater
        Return UpgraderSteps.LoadStep(Ede(), version)
    End Function

    <Fact>
    Public Sub EachVersionGetsTheStepToTheNextUpToTheCheckersVersion()
        Ede()
        Dim required As Integer = New EdeDataChecker().RequiredVersion
        Assert.Equal(84, required)

        For version As Integer = 0 To required - 1
            Dim updater As BaseSqlServerUpdater = StepFrom(version)

            Assert.Equal(version, updater.VersionFrom)
            Assert.Equal(version + 1, updater.VersionTo)
            ' Each step is its own class, named after its versions; 3, 10, 11 and 41 change no schema.
            If {3, 10, 11, 41}.Contains(version) Then
                Assert.Equal("SimpleVersionUpdater", updater.GetType().Name)
            Else
                Assert.Equal(String.Format("Version{0:0000}To{1:0000}Updater", version, version + 1), updater.GetType().Name)
            End If
            Assert.Empty(updater.NeighborDbRequirements)
        Next

        Assert.Throws(Of InvalidOperationException)(Function() StepFrom(required))
    End Sub

    <Fact>
    Public Sub Step15To16CreatesTheYearProcedureThatCalculUbeCollectionCallsOnTheUbeTable()
        Dim texts As List(Of String) = FilledSql(StepFrom(15))

        ' CalculUbeCollection.Load(an, dept) reads a year through stats.sp_getcol_CALCUL_UBE_Annee.
        Dim proc As String = texts.Single(Function(t) t.StartsWith("CREATE PROCEDURE stats.sp_getcol_CALCUL_UBE_Annee" & Environment.NewLine))
        Assert.Contains("SELECT * FROM stats.CALCUL_UBE" & Environment.NewLine, proc)
    End Sub

    <Fact>
    Public Sub ModuleCheckLeavesTheBelterexSchemaToItsOwnUpgrader()
        Assert.False(CBool(UpgraderSteps.CallProtected(Ede(), "FilterSqlCheckCommands", New SqlCheckCommand("BELTEREX.sp_get_Bovin"))))
        Assert.True(CBool(UpgraderSteps.CallProtected(Ede(), "FilterSqlCheckCommands", New SqlCheckCommand("ede.sp_get_GDS_CHEPTEL_ASDA"))))
    End Sub

End Class
