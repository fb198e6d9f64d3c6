' Queues the SQL that moves the belterex schema between the numbers 23 and 24 given to the base
' updater. The changes are a composite clustered primary key on ECB, two procedures that read ECB,
' a schema-bound view that joins QVAE values to QCRI labels, and two procedures that read that
' view. The constructor hands the base class a new data worker, a checker and the two numbers.
' FillSqlCommands only adds scripts to the queue, in the order written, and running them is left
' to the base class. The key is queued before the ECB procedures, and the view before the
' procedures that select from it.
Namespace Lordaren.Belterex.Data.Updates
  Friend NotInheritable Class Version0023To0024Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    Public Sub New()
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 23, 24)
    End Sub

#Region "Private methods"

    Protected Overrides Sub FillSqlCommands()
      ' The five key columns are the same five that sp_get_ECB filters on, so that procedure
      ' returns at most one row. Adding the key fails if existing ECB rows already share a key
      ' combination or hold NULL in any of these columns. The table is clustered on the key, and
      ' the index goes on the BELTEREX filegroup.
      EnqueueWithInfo("ALTER TABLE [belterex].[ECB]" & Environment.NewLine &
                      "ADD CONSTRAINT [ECB_pk]" & Environment.NewLine &
                      "PRIMARY KEY CLUSTERED ([CpCheptel], [Cheptel], [TDDebCon], [CodeRace], [TypeContrat])" & Environment.NewLine &
                      "WITH (" & Environment.NewLine &
                      "  PAD_INDEX = OFF," & Environment.NewLine &
                      "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                      "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                      "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                      "ON [BELTEREX]")

      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_ECB" & Environment.NewLine &
                      "       @CpCheptel char(2)," & Environment.NewLine &
                      "       @Cheptel char(8)," & Environment.NewLine &
                      "       @TDDebCon datetime," & Environment.NewLine &
                      "       @CodeRace char(2)," & Environment.NewLine &
                      "       @TypeContrat char(1)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT *" & Environment.NewLine &
                      "  FROM belterex.ECB" & Environment.NewLine &
                      "  WHERE ((CpCheptel=@CpCheptel) AND (Cheptel=@Cheptel) AND (TDDebCon=@TDDebCon) AND (CodeRace=@CodeRace) AND (TypeContrat=@TypeContrat))" & Environment.NewLine &
                      "END")

      ' Any @OnlyActif other than 1, including NULL, falls to the ELSE branch and returns every
      ' contract of the holding. With 1, only rows whose TDFinCon is NULL come back. Both branches
      ' sort by TDDebCon, then CodeRace.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_ECB" & Environment.NewLine &
                      "       @CpCheptel char(2)," & Environment.NewLine &
                      "       @Cheptel char(8)," & Environment.NewLine &
                      "       @OnlyActif bit" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "  IF (@OnlyActif=1)" & Environment.NewLine &
                      "   BEGIN" & Environment.NewLine &
                      "    SELECT * FROM belterex.ECB" & Environment.NewLine &
                      "    WHERE ((CpCheptel=@CpCheptel) AND (Cheptel=@Cheptel) AND (TDFinCon IS NULL))" & Environment.NewLine &
                      "    ORDER BY TDDebCon, CodeRace" & Environment.NewLine &
                      "   END" & Environment.NewLine &
                      "  ELSE" & Environment.NewLine &
                      "   BEGIN" & Environment.NewLine &
                      "    SELECT * FROM belterex.ECB" & Environment.NewLine &
                      "    WHERE ((CpCheptel=@CpCheptel) AND (Cheptel=@Cheptel))" & Environment.NewLine &
                      "    ORDER BY TDDebCon, CodeRace" & Environment.NewLine &
                      "   END" & Environment.NewLine &
                      Environment.NewLine &
                      "END")

      ' SCHEMABINDING requires the two-part names used here, and it stops QVAE and QCRI from being
      ' altered in ways that affect the view while the view exists. The inner join drops QVAE rows
      ' whose Critere has no QCRI row. It also repeats a row once for each QCRI row that shares
      ' its Critere.
      EnqueueWithInfo("CREATE VIEW belterex.V_SUIVI_APCA" & Environment.NewLine &
                      "WITH SCHEMABINDING" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "  SELECT s.CpCheptel," & Environment.NewLine &
                      "         s.Cheptel," & Environment.NewLine &
                      "         s.Critere," & Environment.NewLine &
                      "         l.Libelle," & Environment.NewLine &
                      "         s.Departement," & Environment.NewLine &
                      "         s.Periode," & Environment.NewLine &
                      "         s.Valeur" & Environment.NewLine &
                      "  FROM belterex.QVAE s" & Environment.NewLine &
                      "  INNER JOIN belterex.QCRI l" & Environment.NewLine &
                      "  ON s.Critere = l.Critere")

      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_V_SUIVI_APCA" & Environment.NewLine &
                      "       @CpCheptel char(2)," & Environment.NewLine &
                      "       @Cheptel char(8)," & Environment.NewLine &
                      "       @Periode char(6)," & Environment.NewLine &
                      "       @Critere char(6)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT * FROM belterex.V_SUIVI_APCA" & Environment.NewLine &
                      "  WHERE ((CpCheptel=@CpCheptel) AND (Cheptel=@Cheptel) AND (Periode=@Periode) AND (Critere=@Critere))" & Environment.NewLine &
                      "END")

      ' Uses the same filter as sp_get_V_SUIVI_APCA without @Critere, so it returns all criteria
      ' of one holding and period, sorted by Critere.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_V_SUIVI_APCA" & Environment.NewLine &
                      "       @CpCheptel char(2)," & Environment.NewLine &
                      "       @Cheptel char(8)," & Environment.NewLine &
                      "       @Periode char(6)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT * FROM belterex.V_SUIVI_APCA" & Environment.NewLine &
                      "  WHERE ((CpCheptel=@CpCheptel) AND (Cheptel=@Cheptel) AND (Periode=@Periode))" & Environment.NewLine &
                      "  ORDER BY Critere" & Environment.NewLine &
                      "END")
    End Sub

#End Region

  End Class
End Namespace
