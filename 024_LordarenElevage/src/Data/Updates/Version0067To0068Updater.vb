' Moves the Elevage SQL Server schema from version 67 to version 68 by queuing the text of five
' stored-procedure batches. The constructor hands the base updater a data worker, a checker and
' the two version numbers. The base then calls FillSqlCommands to gather the batches. Two of them
' redefine existing procedures that return the latest gestation row for a mother up to a limit
' date. The other three create new procedures that each return one maximum date.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Imports Lordaren.Elevage.Data

Namespace Lordaren.Elevage.Data.Updates
''' <summary>
''' NotInheritable and Friend, so only this assembly can create the updater, and it cannot be
''' extended.
''' </summary>
NotInheritable Friend Class Version0067To0068Updater
   Inherits BaseSqlServerUpdater

   Public Sub New()
      ' 67 and 68 are the source and target versions passed to the base. If a value is changed
      ' here, the updater no longer matches the step its name describes.
      MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 67, 68)
   End Sub

   ''' <summary>
   ''' The batches are queued in the order they are written. The ALTER statements need their
   ''' procedures to exist already, and each CREATE fails if the procedure is already there.
   ''' </summary>
   Protected Overrides Sub FillSqlCommands()
      ' The subquery takes the latest DtFinGestation on or before @DtLimite for the mother. The
      ' join then returns every FG column of the rows that have that date. For example, rows
      ' ending on days 10 and 40 with a limit of day 30 return only the day-10 row. If two rows
      ' share the maximum date, both are returned. If no row qualifies, MAX is NULL and the result
      ' is empty.
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_get_FG_DerniereFg" & Environment.NewLine & _
                      "       @CpMere char(2)," & Environment.NewLine & _
                      "       @NumMere varchar(12)," & Environment.NewLine & _
                      "       @DtLimite datetime" & Environment.NewLine & _
                      "AS" & Environment.NewLine & _
                      "BEGIN" & Environment.NewLine & _
                      Environment.NewLine & _
                      vbTab & "SELECT f.*" & Environment.NewLine & _
                      "    FROM belterex.FG f" & Environment.NewLine & _
                      "    INNER JOIN (SELECT MAX(DtFinGestation) AS MaxDtFg FROM belterex.FG" & Environment.NewLine & _
                      "                WHERE ((CpMere=@CpMere) AND (NumMere=@NumMere) AND (DtFinGestation<=@DtLimite))" & Environment.NewLine & _
                      "               ) As rqMaxFg" & Environment.NewLine & _
                      "    ON ((f.CpMere=@CpMere) AND (f.NumMere=@NumMere) AND (f.DtFinGestation=rqMaxFg.MaxDtFg));" & Environment.NewLine & _
                      Environment.NewLine & _
                      "END")

      ' Uses the same max-date join as the previous batch, but reads from V_RVG_FG instead of FG,
      ' so callers get the same shape of result from either source.
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_get_V_RVG_FG_DerniereFg" & Environment.NewLine & _
                      "       @CpMere char(2)," & Environment.NewLine & _
                      "       @NumMere varchar(12)," & Environment.NewLine & _
                      "       @DtLimite datetime" & Environment.NewLine & _
                      "AS" & Environment.NewLine & _
                      "BEGIN" & Environment.NewLine & _
                      Environment.NewLine & _
                      vbTab & "SELECT f.*" & Environment.NewLine & _
                      "    FROM belterex.V_RVG_FG f" & Environment.NewLine & _
                      "    INNER JOIN (SELECT MAX(DtFinGestation) AS MaxDtFg FROM belterex.V_RVG_FG" & Environment.NewLine & _
                      "                WHERE ((CpMere=@CpMere) AND (NumMere=@NumMere) AND (DtFinGestation<=@DtLimite))" & Environment.NewLine & _
                      "               ) As rqMaxFg" & Environment.NewLine & _
                      "    ON ((f.CpMere=@CpMere) AND (f.NumMere=@NumMere) AND (f.DtFinGestation=rqMaxFg.MaxDtFg));" & Environment.NewLine & _
                      Environment.NewLine & _
                      "END")

      ' @TypeEven is compared with LIKE, so the caller may pass a wildcard pattern to match
      ' several event types. MAX without GROUP BY always returns a single row. That row holds NULL
      ' when the animal has no matching event on or before @DtLimite.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getval_EVTREPRO_DernierEvt" & Environment.NewLine & _
                      "       @PaysBovin char(2)," & Environment.NewLine & _
                      "       @Bovin varchar(12)," & Environment.NewLine & _
                      "       @TypeEven varchar(2)," & Environment.NewLine & _
                      "       @DtLimite datetime" & Environment.NewLine & _
                      "AS" & Environment.NewLine & _
                      "BEGIN" & Environment.NewLine & _
                      Environment.NewLine & _
                      vbTab & "SELECT Max(TDEven) AS DtDernierEvt" & Environment.NewLine & _
                      "    FROM belterex.EVTREPRO" & Environment.NewLine & _
                      "    WHERE ((PaysBovin=@PaysBovin)" & Environment.NewLine & _
                      "       AND (Bovin=@Bovin)" & Environment.NewLine & _
                      "       AND (TypeEven like @TypeEven)" & Environment.NewLine & _
                      "       AND (TDEven<=@DtLimite));" & Environment.NewLine & _
                      Environment.NewLine & _
                      "END")

      ' Returns the latest DtNaissance among calves of the given mother up to the limit date. This
      ' gives a single value, not a row. With no calves it returns NULL.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getval_BOV_DernierVelage" & Environment.NewLine & _
                      "       @CpMere char(2)," & Environment.NewLine & _
                      "       @NumMere varchar(12)," & Environment.NewLine & _
                      "       @DtLimite datetime" & Environment.NewLine & _
                      "AS" & Environment.NewLine & _
                      "BEGIN" & Environment.NewLine & _
                      Environment.NewLine & _
                      vbTab & "SELECT Max(DtNaissance) AS DtDernierVelage" & Environment.NewLine & _
                      "    FROM belterex.BOV" & Environment.NewLine & _
                      "    WHERE ((CpMere=@CpMere)" & Environment.NewLine & _
                      "       AND (NumMere=@NumMere)" & Environment.NewLine & _
                      "       AND (DtNaissance<=@DtLimite));" & Environment.NewLine & _
                      Environment.NewLine & _
                      "END")

      ' Gives the same single-date answer as the BOV version, but reads RVG_BOFIGE. The mother
      ' parameters are bound to COPAIP and NUNATI, and the date is taken from DAFIGE.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getval_RVG_BOFIGE_DernierVelage" & Environment.NewLine & _
                      "       @CpMere char(2)," & Environment.NewLine & _
                      "       @NumMere varchar(12)," & Environment.NewLine & _
                      "       @DtLimite datetime" & Environment.NewLine & _
                      "AS" & Environment.NewLine & _
                      "BEGIN" & Environment.NewLine & _
                      Environment.NewLine & _
                      vbTab & "SELECT Max(DAFIGE) AS DtDernierVelage" & Environment.NewLine & _
                      "    FROM belterex.RVG_BOFIGE" & Environment.NewLine & _
                      "    WHERE ((COPAIP=@CpMere)" & Environment.NewLine & _
                      "       AND (NUNATI=@NumMere)" & Environment.NewLine & _
                      "       AND (DAFIGE<=@DtLimite));" & Environment.NewLine & _
                      Environment.NewLine & _
                      "END")
   End Sub
End Class
End Namespace
