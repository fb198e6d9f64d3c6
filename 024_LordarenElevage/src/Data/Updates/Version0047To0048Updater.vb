' Moves the database schema from version 47 to version 48. It builds a reference table of daily
' working time, where each row has a validity period, together with its maintenance and lookup
' procedures and a first row. It also makes stats.CL_BILAN_ACTIVITE.TotalMinutes a non-null int.
' The constructor hands the base updater a data worker, a checker and the two version numbers, and
' FillSqlCommands adds the statements through the Enqueue helpers. Within the table step, drops
' come first, then the table, its index, the procedures and the seed row, because each later
' statement relies on objects made before it.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

  Friend NotInheritable Class Version0047To0048Updater
    Inherits BaseSqlServerUpdater

#Region "Constructeur"

    Public Sub New()
      ' Passes a fresh worker from EdeDataWorker.NewInstance, a new EdeDataChecker, the source
      ' version 47 and the target version 48, which must stay in step with the class name.
      MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 47, 48)
    End Sub

#End Region

#Region "Méthodes de mise à jour"

    Protected Overrides Sub FillSqlCommands()
      ' The generated Action_CL_TPS_TRAVAIL_JOUR takes @MODE 'I', 'U' or 'D', and any other value
      ' matches none of its IF blocks, so nothing happens. Only 'I' writes @IdTpsTravailJour back,
      ' taken from SCOPE_IDENTITY(), so a caller gets the new key from that output parameter. 'U'
      ' and 'D' read it as the key of the row to change or remove.
      Create_CL_TPS_TRAVAIL_JOUR()
      Maj_CL_BILAN_ACTIVITE()
    End Sub

    Private Sub Create_CL_TPS_TRAVAIL_JOUR()

      ' Procedures are dropped before the table they use, and all of them before the CREATE
      ' statements below, so the step can run against a database that already holds these objects.
      EnqueueDropProcedure("ref.Action_CL_TPS_TRAVAIL_JOUR", True)
      EnqueueDropProcedure("ref.sp_get_CL_TPS_TRAVAIL_JOUR_Id", True)
      EnqueueDropProcedure("ref.sp_get_CL_TPS_TRAVAIL_JOUR_DtRech", True)
      EnqueueDropProcedure("ref.sp_getcol_CL_TPS_TRAVAIL_JOUR_All", True)
      EnqueueDropProcedure("ref.sp_getchevauchement_CL_TPS_TRAVAIL_JOUR", True)
      EnqueueDropTable("ref.CL_TPS_TRAVAIL_JOUR", True)

      ' A NULL DtFinValidite leaves a period open-ended, and both lookup procedures treat that as
      ' still valid. The seed row added at the end of this method stores 420 minutes with no end
      ' date, so it applies from its start onwards. Its start literal has the same digits for day
      ' and month, so it reads the same under day-first or month-first date settings.
      EnqueueWithInfo("CREATE TABLE ref.CL_TPS_TRAVAIL_JOUR (" & Environment.NewLine &
                      "  IdTpsTravailJour int IDENTITY(1, 1) NOT NULL," & Environment.NewLine &
                      "  DtDebutValidite datetime NOT NULL," & Environment.NewLine &
                      "  DtFinValidite datetime NULL," & Environment.NewLine &
                      "  TpsTravailJour smallint NOT NULL," & Environment.NewLine &
                      "  Commentaire varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine &
                      "  CONSTRAINT CL_TPS_TRAVAIL_JOUR_pk PRIMARY KEY CLUSTERED (IdTpsTravailJour)" & Environment.NewLine &
                      "    WITH (" & Environment.NewLine &
                      "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                      "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                      ")" & Environment.NewLine &
                      "ON [PRIMARY]")

      ' Index on DtDebutValidite, the column that the date lookup filters on and that the full
      ' list is sorted by.
      EnqueueCreateIndex("ref.CL_TPS_TRAVAIL_JOUR", "CL_TPS_TRAVAIL_JOUR_uq", "DtDebutValidite", "EDE")

      ' L'action unique
      EnqueueWithInfo("CREATE PROCEDURE ref.Action_CL_TPS_TRAVAIL_JOUR" & Environment.NewLine &
                      "       @MODE char(1)," & Environment.NewLine &
                      "       @IdTpsTravailJour int OUTPUT," & Environment.NewLine &
                      "       @DtDebutValidite datetime," & Environment.NewLine &
                      "       @DtFinValidite datetime," & Environment.NewLine &
                      "       @TpsTravailJour smallint," & Environment.NewLine &
                      "       @Commentaire varchar(100)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "     IF (@MODE='I')" & Environment.NewLine &
                      "        BEGIN" & Environment.NewLine &
                      "            INSERT INTO ref.CL_TPS_TRAVAIL_JOUR" & Environment.NewLine &
                      "                   (DtDebutValidite," & Environment.NewLine &
                      "                    DtFinValidite," & Environment.NewLine &
                      "                    TpsTravailJour," & Environment.NewLine &
                      "                    Commentaire)" & Environment.NewLine &
                      "            VALUES" & Environment.NewLine &
                      "                   (@DtDebutValidite," & Environment.NewLine &
                      "                    @DtFinValidite," & Environment.NewLine &
                      "                    @TpsTravailJour," & Environment.NewLine &
                      "                    @Commentaire);" & Environment.NewLine &
                      "            SET @IdTpsTravailJour = SCOPE_IDENTITY();" & Environment.NewLine &
                      "        END" & Environment.NewLine &
                      Environment.NewLine &
                      "     IF (@MODE='U')" & Environment.NewLine &
                      "            UPDATE ref.CL_TPS_TRAVAIL_JOUR" & Environment.NewLine &
                      "            SET DtDebutValidite=@DtDebutValidite," & Environment.NewLine &
                      "                DtFinValidite=@DtFinValidite," & Environment.NewLine &
                      "                TpsTravailJour=@TpsTravailJour," & Environment.NewLine &
                      "                Commentaire=@Commentaire" & Environment.NewLine &
                      "            WHERE (IdTpsTravailJour=@IdTpsTravailJour);" & Environment.NewLine &
                      Environment.NewLine &
                      "     IF (@MODE='D')" & Environment.NewLine &
                      "            DELETE FROM ref.CL_TPS_TRAVAIL_JOUR" & Environment.NewLine &
                      "            WHERE (IdTpsTravailJour=@IdTpsTravailJour);" & Environment.NewLine &
                      Environment.NewLine &
                      "END")

      ' Returns the row with the given key, or an empty set when no row has it.
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_get_CL_TPS_TRAVAIL_JOUR_Id" & Environment.NewLine &
                      "       @IdTpsTravailJour int" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT *" & Environment.NewLine &
                      "  FROM ref.CL_TPS_TRAVAIL_JOUR" & Environment.NewLine &
                      "  WHERE IdTpsTravailJour=@IdTpsTravailJour;" & Environment.NewLine &
                      "END")

      ' Periods are start-inclusive and end-exclusive: a row valid from day 10 to day 20 is
      ' returned for day 10 up to just before day 20, but not for day 20 itself. A row with a NULL
      ' end is returned for every date from its start. If stored periods overlap, more than one
      ' row can come back.
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_get_CL_TPS_TRAVAIL_JOUR_DtRech" & Environment.NewLine &
                      "       @DtRech datetime" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT *" & Environment.NewLine &
                      "  FROM ref.CL_TPS_TRAVAIL_JOUR" & Environment.NewLine &
                      "  WHERE (DtDebutValidite<=@DtRech) AND" & Environment.NewLine &
                      "        ((DtFinValidite IS NULL) OR (DtFinValidite>@DtRech));" & Environment.NewLine &
                      "END")

      ' Returns every row with the earliest start first, so periods come back in chronological
      ' order.
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_getcol_CL_TPS_TRAVAIL_JOUR_All" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT *" & Environment.NewLine &
                      "  FROM ref.CL_TPS_TRAVAIL_JOUR" & Environment.NewLine &
                      "  ORDER BY DtDebutValidite ASC;" & Environment.NewLine &
                      "END")

      ' sp_getchevauchement_CL_TPS_TRAVAIL_JOUR
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_getchevauchement_CL_TPS_TRAVAIL_JOUR" & Environment.NewLine &
                      "       @IdTpsTravailJour int," & Environment.NewLine &
                      "       @DtDebutValidite datetime," & Environment.NewLine &
                      "       @DtFinValidite datetime" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "     IF (@IdTpsTravailJour Is Null) SET @IdTpsTravailJour=-1;" & Environment.NewLine &
                      Environment.NewLine &
                      "     IF (@DtFinValidite is Null)" & Environment.NewLine &
                      "          BEGIN" & Environment.NewLine &
                      "               SELECT count(*)" & Environment.NewLine &
                      "               FROM ref.CL_TPS_TRAVAIL_JOUR" & Environment.NewLine &
                      "               WHERE ((IdTpsTravailJour<>@IdTpsTravailJour) AND (DtDebutValidite>=@DtDebutValidite))" & Environment.NewLine &
                      "                  OR ((IdTpsTravailJour<>@IdTpsTravailJour) AND (DtFinValidite>=@DtDebutValidite))" & Environment.NewLine &
                      "                  OR ((IdTpsTravailJour<>@IdTpsTravailJour) AND (DtFinValidite Is Null))" & Environment.NewLine &
                      "          END" & Environment.NewLine &
                      "     ELSE" & Environment.NewLine &
                      "          BEGIN" & Environment.NewLine &
                      "               SELECT count(*)" & Environment.NewLine &
                      "               FROM ref.CL_TPS_TRAVAIL_JOUR" & Environment.NewLine &
                      "               WHERE ((IdTpsTravailJour<>@IdTpsTravailJour) AND (DtDebutValidite<=@DtFinValidite) AND (DtFinValidite>=@DtDebutValidite) )" & Environment.NewLine &
                      "                  OR ((IdTpsTravailJour<>@IdTpsTravailJour) AND (DtDebutValidite<=@DtFinValidite) AND (DtFinValidite Is Null))" & Environment.NewLine &
                      "          END" & Environment.NewLine &
                      Environment.NewLine &
                      "END")
      ' Insertion de la première valeur
      Enqueue("INSERT INTO ref.CL_TPS_TRAVAIL_JOUR (DtDebutValidite, TpsTravailJour, Commentaire) VALUES ('01/01/2012', 420, '420 minutes = 7 heures/jour');")

    End Sub

    Private Sub Maj_CL_BILAN_ACTIVITE()
      ' SQL Server rejects this change if any existing row holds NULL in TotalMinutes or a value
      ' that cannot convert to int.
      Enqueue("ALTER TABLE stats.CL_BILAN_ACTIVITE ALTER COLUMN TotalMinutes int NOT NULL;")
    End Sub

#End Region

  End Class

End Namespace
