' Rebuilds the stats objects that count, for each month, department code and species code, the
' Cheptel entries of belterex.PRD whose period covers that date. The two procedures and the table
' are dropped first. The table is then recreated, followed by the sub-procedure that computes and
' inserts one count, then the driver that empties the table and calls the sub-procedure ten times
' per month. Nothing queued here executes the driver, so the table stays empty after the update
' until stats.sp_ChercheNbCheptels is run.
Option Strict On
Option Explicit On
Option Infer Off

Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

    ''' <summary>
    ''' Met à jour la base de données de la version 0.0.27 vers la version 0.0.28.
    ''' </summary>
    Friend NotInheritable Class Version0027To0028Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            ' 27 and 28 continue from the 26 and 27 passed by the previous updater, linking this
            ' step into the same version chain.
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker, 27, 28)
        End Sub

        ''' <summary>
        ''' The drops come before any create because CREATE TABLE and CREATE PROCEDURE fail when the
        ''' name is already taken. After that the creates follow dependency order: the table, then
        ''' the sub-procedure that inserts into it, then the driver that calls the sub-procedure.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' The procedures are dropped before the table they write into.
            Me.EnqueueDropProcedure("stats.sp_ChercheNbCheptels_SubProc", True)
            Me.EnqueueDropProcedure("stats.sp_ChercheNbCheptels", True)
            ' Dropping and recreating the table, rather than altering it, discards any counts
            ' already stored. They come back only when the driver procedure is executed again.
            Me.EnqueueDropTable("stats.EVOLUTION_CHEPTELS", True)

            ' The clustered primary key allows one count per (DateComptage, Departement, Espece).
            ' A second insert for the same triple fails, which is why the driver truncates before
            ' its loop. Each month in that loop has its own date, so the ten inserts per month
            ' never collide. COUNT never yields NULL, so NombreExploitations always satisfies its
            ' NOT NULL. ON [EDE] places the table on a filegroup of that name, which the database
            ' must have.
            Me.EnqueueWithInfo("CREATE TABLE stats.EVOLUTION_CHEPTELS (" & Environment.NewLine & _
                               "  [DateComptage] datetime NOT NULL," & Environment.NewLine & _
                               "  [Departement] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                               "  [Espece] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                               "  [NombreExploitations] int NOT NULL," & Environment.NewLine & _
                               "  CONSTRAINT [EVOLUTION_CHEPTELS_pk] PRIMARY KEY CLUSTERED ([DateComptage], [Departement], [Espece])" & Environment.NewLine & _
                               ")" & Environment.NewLine & _
                               "ON [EDE]")

            ' Counts belterex.PRD rows whose Cheptel starts with @Dept and whose period is open at
            ' @DtRech. Open means TDDebPr is on or before that date and TDFinPr is NULL or
            ' strictly after it, so a period ending exactly on 2003-07-01 does not count on that
            ' date. 'Z' combines Espece 'O' and 'C' and groups by Cheptel, so a Cheptel listed
            ' under both counts once. Other codes count matching rows directly, so two open rows
            ' for one Cheptel count twice. With no match the count is 0, and one row is always
            ' inserted.
            Me.EnqueueWithInfo("CREATE PROCEDURE stats.sp_ChercheNbCheptels_SubProc" & _
                               Environment.NewLine & "   @DtRech datetime," & _
                               Environment.NewLine & "   @Dept char(2)," & _
                               Environment.NewLine & "   @Espece char(1)" & _
                               Environment.NewLine & "AS" & _
                               Environment.NewLine & "BEGIN" & _
                               Environment.NewLine & Environment.NewLine & _
                               "  -- Paramètres" & _
                               Environment.NewLine & "  DECLARE @NbExp AS int;" & _
                               Environment.NewLine & "  IF (@Espece='Z')" & _
                               Environment.NewLine & "   BEGIN" & _
                               Environment.NewLine & "    SET @NbExp = (SELECT COUNT(rq.Cheptel) FROM" & _
                               Environment.NewLine & "                  (SELECT Cheptel" & _
                               Environment.NewLine & "                   FROM belterex.PRD" & _
                               Environment.NewLine & "                   WHERE ((LEFT(Cheptel,2)=@Dept)" & _
                               Environment.NewLine & "                      AND ((Espece='O') OR (Espece='C'))" & _
                               Environment.NewLine & "                      AND (TDDebPr<=@DtRech)" & _
                               Environment.NewLine & "                      AND ((TDFinPr IS NULL) OR (TDFinPr>@DtRech)))" & _
                               Environment.NewLine & "                   GROUP BY Cheptel) rq" & _
                               Environment.NewLine & "                 );" & _
                               Environment.NewLine & "   END" & _
                               Environment.NewLine & "  ELSE" & _
                               Environment.NewLine & "   BEGIN" & _
                               Environment.NewLine & "    SET @NbExp = (SELECT COUNT(Cheptel)" & _
                               Environment.NewLine & "                  FROM belterex.PRD" & _
                               Environment.NewLine & "                  WHERE ((LEFT(Cheptel,2)=@Dept)" & _
                               Environment.NewLine & "                     AND (Espece=@Espece)" & _
                               Environment.NewLine & "                     AND (TDDebPr<=@DtRech)" & _
                               Environment.NewLine & "                     AND ((TDFinPr IS NULL) OR (TDFinPr>@DtRech))));" & _
                               Environment.NewLine & "   END" & _
                               Environment.NewLine & Environment.NewLine & _
                               "  -- Requête d'insertion" & _
                               Environment.NewLine & "  INSERT INTO stats.EVOLUTION_CHEPTELS" & _
                               Environment.NewLine & "    (DateComptage, Departement, Espece, NombreExploitations)" & _
                               Environment.NewLine & "  VALUES" & _
                               Environment.NewLine & "    (@DtRech, @Dept, @Espece, @NbExp);" & _
                               Environment.NewLine & Environment.NewLine & _
                               "END")

            ' Truncates the table, then inserts 10 rows per month (2 departments × 5 species
            ' codes) from @MinDate up to today. For example, 12 months give 120 rows. The start
            ' literal uses the unseparated yyyymmdd form, which is read the same whatever the
            ' login's language. Nothing here wraps the loop in a transaction: a failure
            ' partway leaves the months already written in place.
            Me.EnqueueWithInfo("CREATE PROCEDURE stats.sp_ChercheNbCheptels" & _
                               Environment.NewLine & "AS" & _
                               Environment.NewLine & "BEGIN" & _
                               Environment.NewLine & Environment.NewLine & _
                               "  -- Paramètres" & _
                               Environment.NewLine & "  DECLARE @MinDate AS datetime;" & _
                               Environment.NewLine & "  DECLARE @MaxDate AS datetime;" & _
                               Environment.NewLine & "  DECLARE @CurDate AS datetime;" & _
                               Environment.NewLine & "  DECLARE @NbExp AS int;" & _
                               Environment.NewLine & Environment.NewLine & _
                               "  SET @MinDate='20030701';" & _
                               Environment.NewLine & "  SET @MaxDate=GETDATE();" & _
                               Environment.NewLine & "  SET @CurDate=@MinDate;" & _
                               Environment.NewLine & Environment.NewLine & _
                               "   -- Vidange de la table de stockage des résultats" & _
                               Environment.NewLine & "  TRUNCATE TABLE stats.EVOLUTION_CHEPTELS;" & _
                               Environment.NewLine & Environment.NewLine & _
                               "   -- DEBUT TRAITEMENT ----------------------" & _
                               Environment.NewLine & "  WHILE (@CurDate<=@MaxDate)" & _
                               Environment.NewLine & "  BEGIN" & _
                               Environment.NewLine & Environment.NewLine & _
                               "    EXEC stats.sp_ChercheNbCheptels_SubProc @DtRech=@CurDate, @Dept='67', @Espece='B';" & _
                               Environment.NewLine & "    EXEC stats.sp_ChercheNbCheptels_SubProc @DtRech=@CurDate, @Dept='68', @Espece='B';" & _
                               Environment.NewLine & "    EXEC stats.sp_ChercheNbCheptels_SubProc @DtRech=@CurDate, @Dept='67', @Espece='O';" & _
                               Environment.NewLine & "    EXEC stats.sp_ChercheNbCheptels_SubProc @DtRech=@CurDate, @Dept='68', @Espece='O';" & _
                               Environment.NewLine & "    EXEC stats.sp_ChercheNbCheptels_SubProc @DtRech=@CurDate, @Dept='67', @Espece='C';" & _
                               Environment.NewLine & "    EXEC stats.sp_ChercheNbCheptels_SubProc @DtRech=@CurDate, @Dept='68', @Espece='C';" & _
                               Environment.NewLine & "    EXEC stats.sp_ChercheNbCheptels_SubProc @DtRech=@CurDate, @Dept='67', @Espece='P';" & _
                               Environment.NewLine & "    EXEC stats.sp_ChercheNbCheptels_SubProc @DtRech=@CurDate, @Dept='68', @Espece='P';" & _
                               Environment.NewLine & "    EXEC stats.sp_ChercheNbCheptels_SubProc @DtRech=@CurDate, @Dept='67', @Espece='Z';" & _
                               Environment.NewLine & "    EXEC stats.sp_ChercheNbCheptels_SubProc @DtRech=@CurDate, @Dept='68', @Espece='Z';" & _
                               Environment.NewLine & Environment.NewLine & _
                               "    SET @CurDate=DATEADD(m, 1, @CurDate);" & _
                               Environment.NewLine & Environment.NewLine & _
                               "  END" & _
                               Environment.NewLine & "  -- FIN TRAITEMENT --------------------------" & _
                               Environment.NewLine & Environment.NewLine & _
                               "END")
        End Sub
    End Class

End Namespace
