Imports GallaTor.Config
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.Belterex.Data
Imports Lordaren.Core.Data
Imports Lordaren.Progs.Objets.Security

''' <summary>
''' The upgrade chain of the 'belterex' schema, read through the upgrader's own LoadUpdater; no
''' server is reached (the workers only build their connection strings).
''' </summary>
' Sets LordarenSqlServerWorker.Contexte for the process, as the MajIC starts do.
<Collection("MajIC")>
Public Class BelterexUpgradeTests

    ''' <summary>
    ''' A SQL Server worker whose schema version is set by the test.
    ''' </summary>
    Friend NotInheritable Class FixedVersionWorker : Inherits SqlServerWorker
        Public Version As DBVersion

        Public Sub New(version As Integer)
            MyBase.New(String.Empty, "EDE", String.Empty)
            Me.Version = New DBVersion(version)
        End Sub

        Public Overrides Function GetDatabaseVersion() As DBVersion
            Return Version
        End Function

        Protected Overrides Function FindDatabaseVersionPropertyName() As String
            Return "DB_VERSION"
        End Function

        Protected Overrides Function FindDatabaseUpdateDatePropertyName() As String
            Return String.Empty
        End Function
    End Class

    Friend NotInheritable Class FixedVersionChecker : Inherits BaseDatabaseChecker(Of FixedVersionWorker)
        Public Sub New(version As Integer, Optional required As Integer = 111)
            MyBase.New(New FixedVersionWorker(version), required)
        End Sub
    End Class

    ''' <summary>
    ''' The base upgrader over the real Belterex steps, on a database at a given version.
    ''' </summary>
    Private NotInheritable Class BelterexStepsUpgrader : Inherits BaseSqlServerUpgrader(Of FixedVersionWorker, BaseSqlServerUpdater)
        Public Sub New(checker As FixedVersionChecker, dbDic As DBVersionDictionary)
            MyBase.New(LordarenDatabases.EdeSchemaBelterex, checker.Worker, checker, 3600, dbDic)
        End Sub

        Public Overrides ReadOnly Property Libelle As String
            Get
                Return "belterex"
            End Get
        End Property

        Protected Overrides Function LoadUpdater(databaseVersion As DBVersion) As BaseSqlServerUpdater
            Return StepFrom(databaseVersion.Value)
        End Function
    End Class

    Private Shared _Belterex As BelterexDataUpgrader

    Private Shared Function StepFrom(version As Integer) As BaseSqlServerUpdater
        If _Belterex Is Nothing Then
            LordarenSqlServerWorker.Contexte = ContexteExecutionBuilder.GetContexte(SiteExecProg.Home, ModeExecProg.NORMAL, False, False)
            _Belterex = New BelterexDataUpgrader(LordarenDatabases.EdeSchemaBelterex, New DBVersionDictionary())
        End If
        Return LoadStep(_Belterex, version)
    End Function

    <Fact>
    Public Sub EachVersionGetsTheStepToTheNextUpTo111()
        ' The programs ask the belterex schema for the version its last step writes.
        LordarenSqlServerWorker.Contexte = ContexteExecutionBuilder.GetContexte(SiteExecProg.Home, ModeExecProg.NORMAL, False, False)
        Assert.Equal(111, New BelterexDataChecker().RequiredVersion)

        For version As Integer = 0 To 110
            If version = 64 Then Continue For
            Dim updater As BaseSqlServerUpdater = StepFrom(version)

            Assert.Equal(version, updater.VersionFrom)
            Assert.Equal(version + 1, updater.VersionTo)
            ' Only 106 -> 107 waits for another database: INTER_SERVICES at 157.
            If version = 106 Then
                Assert.Equal(157, updater.NeighborDbRequirements(LordarenDatabases.InterServices).Value)
            Else
                Assert.Empty(updater.NeighborDbRequirements)
            End If
        Next

        ' 64 -> 65 has no script in the sources, and 111 is the top: both are refused.
        Assert.Throws(Of InvalidOperationException)(Function() StepFrom(64))
        Assert.Throws(Of InvalidOperationException)(Function() StepFrom(111))
    End Sub

    <Fact>
    Public Sub StepWaitsUntilTheNeighbourDatabaseHasTheVersionItAsks()
        Dim dbDic As New DBVersionDictionary()
        Dim upgrader As New BelterexStepsUpgrader(New FixedVersionChecker(106), dbDic)
        Assert.True(upgrader.NeedUpdate)
        Assert.False(upgrader.CanRunUpdate)
        Assert.Contains("inconnue", upgrader.LibelleNeighborDbRequirements)

        dbDic.Add(LordarenDatabases.InterServices, New DBVersion(156))
        Assert.False(upgrader.CanRunUpdate)
        Assert.Contains("INTER_SERVICES en version 157", upgrader.LibelleNeighborDbRequirements)
        Assert.EndsWith("en attente d'une autre base.", upgrader.Action)
        Assert.False(upgrader.UpdateDatabase(False))

        dbDic(LordarenDatabases.InterServices) = New DBVersion(157)
        Assert.True(upgrader.CanRunUpdate)
        Assert.Equal(String.Empty, upgrader.LibelleNeighborDbRequirements)
    End Sub

    <Fact>
    Public Sub VersionWithoutStepIsShownAndNotRun()
        Dim upgrader As New BelterexStepsUpgrader(New FixedVersionChecker(64), New DBVersionDictionary())

        Assert.True(upgrader.NeedUpdate)
        Assert.False(upgrader.CanRunUpdate)
        Assert.Contains("n'est pas pris en charge", upgrader.Action)
        Assert.False(upgrader.UpdateDatabase(False))
    End Sub

End Class
