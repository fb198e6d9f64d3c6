' Upgrades a SQL Server schema by queuing SQL statements for the base updater to run, adding a
' department value to the QVAD and QVAE data. The constructor hands the base class a data worker,
' a checker and the version pair 4 and 5. FillSqlCommands then fills the queue in a fixed order.
' First the QVAD insert procedure is redefined. Next QVAE gains its column, index and procedure.
' Last, a procedure is run and a view over stats.SyntheseSuiviQualDept is created.
Namespace Lordaren.Belterex.Data.Updates
Friend NotInheritable Class Version0004To0005Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    Public Sub New()
        ' The numbers 4 and 5 match the version pair in the class name.
        MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 4, 5)
    End Sub

    ''' <summary>
    ''' The queue order is the run order, so QVAE's column is in place before the procedure that
    ''' inserts into it is altered.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        Maj_V_QVAD()
        Maj_V_QVAE()
        Maj_SyntheseSuiviQualDept()
    End Sub

    Private Sub Maj_V_QVAD()
        EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_QVAD" & Environment.NewLine &
                        "       @Periode char(6)," & Environment.NewLine &
                        "       @Critere char(6)," & Environment.NewLine &
                        "       @Valeur numeric(10,2)," & Environment.NewLine &
                        "       @Departement varchar(2)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine & Environment.NewLine &
                        "     INSERT INTO belterex.QVAD" & Environment.NewLine &
                        "         (Periode," & Environment.NewLine &
                        "          Critere," & Environment.NewLine &
                        "          Valeur," & Environment.NewLine &
                        "          Departement)" & Environment.NewLine &
                        "     VALUES" & Environment.NewLine &
                        "         (@Periode," & Environment.NewLine &
                        "          @Critere," & Environment.NewLine &
                        "          @Valeur," & Environment.NewLine &
                        "          @Departement)" & Environment.NewLine &
                        "END")
    End Sub

    Private Sub Maj_V_QVAE()
        ' The column is added as nullable first. SQL Server rejects adding a NOT NULL column
        ' without a default to a table that already has rows.
        Enqueue("ALTER TABLE [belterex].[QVAE] ADD [Departement] varchar(2) NULL")
        ' Backfills every existing row with '67' so the NOT NULL change below does not fail on
        ' nulls.
        Enqueue("UPDATE belterex.QVAE SET Departement='67'")
        ' Runs only after the backfill. From here on, each insert must supply a department.
        Enqueue("ALTER TABLE [belterex].[QVAE] ALTER COLUMN [Departement] varchar(2) NOT NULL")
        ' Queues an index named QVAE_idx4 on the new Departement column.
        EnqueueCreateIndex("belterex.QVAE", "QVAE_idx4", "[Departement]", "INDEX")

        ' The procedure now takes @Departement along with the herd fields and writes it into the
        ' column added above.
        EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_QVAE" & Environment.NewLine &
                        "       @Periode char(6)," & Environment.NewLine &
                        "       @Critere char(6)," & Environment.NewLine &
                        "       @CpCheptel char(2)," & Environment.NewLine &
                        "       @Cheptel char(8)," & Environment.NewLine &
                        "       @Valeur numeric(10,2)," & Environment.NewLine &
                        "       @Departement varchar(2)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine & Environment.NewLine &
                        "     INSERT INTO belterex.QVAE" & Environment.NewLine &
                        "         (Periode," & Environment.NewLine &
                        "          Critere," & Environment.NewLine &
                        "          CpCheptel," & Environment.NewLine &
                        "          Cheptel," & Environment.NewLine &
                        "          Valeur," & Environment.NewLine &
                        "          Departement)" & Environment.NewLine &
                        "     VALUES" & Environment.NewLine &
                        "         (@Periode," & Environment.NewLine &
                        "          @Critere," & Environment.NewLine &
                        "          @CpCheptel," & Environment.NewLine &
                        "          @Cheptel," & Environment.NewLine &
                        "          @Valeur," & Environment.NewLine &
                        "          @Departement);" & Environment.NewLine & Environment.NewLine &
                        "END")
    End Sub

    ''' <summary>
    ''' The procedure call is queued ahead of the view creation, so it runs before the view is
    ''' defined.
    ''' </summary>
    Private Sub Maj_SyntheseSuiviQualDept()
        'Récupérer les dept a partir des QVAD
        Enqueue("EXEC belterex.sp_SPTBAF_V_QVAD;")

        ' The inner query keeps only periods with exactly two non-null Departement values. For
        ' example, a period with rows for two departments is kept, while one with a single row is
        ' dropped. The join then returns every row of the kept periods. TOP(100000) is needed
        ' because SQL Server accepts ORDER BY in a view only with TOP, and rows beyond that count
        ' are cut.
        EnqueueWithInfo("CREATE VIEW stats.V_SyntheseSuiviQualDept_For_Graphique" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "  SELECT TOP(100000) stats.SyntheseSuiviQualDept.*" & Environment.NewLine &
                        "  FROM (SELECT stats.SyntheseSuiviQualDept.Periode," & Environment.NewLine &
                        "               Count(stats.SyntheseSuiviQualDept.Departement) AS CompteDeDepartement" & Environment.NewLine &
                        "        FROM stats.SyntheseSuiviQualDept" & Environment.NewLine &
                        "        GROUP BY stats.SyntheseSuiviQualDept.Periode" & Environment.NewLine &
                        "        HAVING (Count(stats.SyntheseSuiviQualDept.Departement)=2)" & Environment.NewLine &
                        "       ) AS PeriodesCommunes" & Environment.NewLine &
                        "  INNER JOIN stats.SyntheseSuiviQualDept" & Environment.NewLine &
                        "  ON PeriodesCommunes.Periode = stats.SyntheseSuiviQualDept.Periode" & Environment.NewLine &
                        "  ORDER BY stats.SyntheseSuiviQualDept.Departement," & Environment.NewLine &
                        "           stats.SyntheseSuiviQualDept.Periode;")
    End Sub
End Class

End Namespace
