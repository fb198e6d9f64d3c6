Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

    ''' <summary>
    ''' Queues the SQL commands that move the database schema from version 46 to 47 for the three
    ''' ref tables EQUA_ETABLISSEMENT, EQUA_COMMUNE and EQUA_DOCUMENT. FillSqlCommands calls three
    ''' private methods in a fixed order, and each method only adds commands through the base class
    ''' Enqueue helpers. EQUA_ETABLISSEMENT gains a column and has its procedures reworked.
    ''' EQUA_COMMUNE is rebuilt around an identity key with its rows copied across. EQUA_DOCUMENT
    ''' keeps its table and gets a new write procedure and a new check. The queued procedures refer
    ''' to each other's tables: the EQUA_ETABLISSEMENT checks count EQUA_COMMUNE and EQUA_DOCUMENT
    ''' rows, and the commune and document checks read EQUA_ETABLISSEMENT dates, matching
    ''' CdEtabEquarissage against IdEtabEquarissage.
    ''' </summary>
    Friend NotInheritable Class Version0046To0047Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so every instance describes the same step, built on a worker from
        ''' EdeDataWorker.NewInstance() and a new EdeDataChecker.
        ''' </summary>
        Public Sub New()
            ' The arguments 46 and 47 are the schema versions this step moves between.
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 46, 47)
        End Sub

        ''' <summary>
        ''' Each call only queues commands, which then run in the order they were queued.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The EQUA_ETABLISSEMENT procedures queued here already name ref.EQUA_COMMUNE and
            ' ref.EQUA_DOCUMENT.
            Maj_EQUA_ETABLISSEMENT()
            ' The rebuild ends with a table under the same name ref.EQUA_COMMUNE, so procedures
            ' queued earlier that reference it by name still reach it when they run.
            Maj_EQUA_COMMUNE()
            ' Last in the queue, and it touches only procedures, not the EQUA_DOCUMENT table
            ' itself.
            Maj_EQUA_DOCUMENT()
        End Sub

        ''' <summary>
        ''' Queues, in order, the new column, the altered write procedure and three recreated read
        ''' procedures for ref.EQUA_ETABLISSEMENT. Each recreated procedure has its own drop queued
        ''' just before it, so it is rebuilt whether or not it already existed.
        ''' </summary>
        Private Sub Maj_EQUA_ETABLISSEMENT()
            ' The column must be added before the procedure below is altered. SQL Server rejects a
            ' reference to a missing column on an existing table. Existing rows receive the
            ' placeholder text as their value.
            EnqueueCreateColumn("ref", "EQUA_ETABLISSEMENT", "NomEtablissement", "varchar(30)", True, False, "'*** A compléter ***'")
            ' Dispatches on @MODE: 'I' inserts, 'U' updates, 'D' deletes, and any other value
            ' changes nothing. The IF blocks are not chained with ELSE, but a char(1) mode can
            ' match only one. Unlike the commune and document procedures, the key
            ' IdEtabEquarissage comes from the caller and is never returned. 'U' rewrites every
            ' other column, including NomEtablissement, so callers must pass the current values of
            ' fields they do not mean to change. ALTER keeps the procedure's existing permissions,
            ' and it fails if the procedure does not exist yet.
            EnqueueWithInfo(
            "ALTER PROCEDURE ref.Action_EQUA_ETABLISSEMENT" & Environment.NewLine &
                    "       @MODE char(1)," & Environment.NewLine &
                    "       @IdEtabEquarissage varchar(10)," & Environment.NewLine &
                    "       @CpCheptel char(2)," & Environment.NewLine &
                    "       @Cheptel char(8)," & Environment.NewLine &
                    "       @DtDebutActivite datetime," & Environment.NewLine &
                    "       @DtFinActivite datetime," & Environment.NewLine &
                    "       @NumServeurVocal varchar(20)," & Environment.NewLine &
                    "       @NumAssistance varchar(20)," & Environment.NewLine &
                    "       @SiteWeb varchar(100)," & Environment.NewLine &
                    "       @NomResponsable varchar(100)," & Environment.NewLine &
                    "       @TelResponsable varchar(20)," & Environment.NewLine &
                    "       @MailResponsable varchar(50)," & Environment.NewLine &
                    "       @Notes varchar(1000)," & Environment.NewLine &
                    "       @NomEtablissement varchar(30)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "     IF (@MODE='I')" & Environment.NewLine &
            "        BEGIN" & Environment.NewLine &
            "            INSERT INTO ref.EQUA_ETABLISSEMENT" & Environment.NewLine &
            "                   (IdEtabEquarissage," & Environment.NewLine &
            "                    CpCheptel," & Environment.NewLine &
            "                    Cheptel," & Environment.NewLine &
            "                    DtDebutActivite," & Environment.NewLine &
            "                    DtFinActivite," & Environment.NewLine &
            "                    NumServeurVocal," & Environment.NewLine &
            "                    NumAssistance," & Environment.NewLine &
            "                    SiteWeb," & Environment.NewLine &
            "                    NomResponsable," & Environment.NewLine &
            "                    TelResponsable," & Environment.NewLine &
            "                    MailResponsable," & Environment.NewLine &
            "                    Notes," & Environment.NewLine &
            "                    NomEtablissement)" & Environment.NewLine &
            "            VALUES" & Environment.NewLine &
            "                   (@IdEtabEquarissage," & Environment.NewLine &
            "                    @CpCheptel," & Environment.NewLine &
            "                    @Cheptel," & Environment.NewLine &
            "                    @DtDebutActivite," & Environment.NewLine &
            "                    @DtFinActivite," & Environment.NewLine &
            "                    @NumServeurVocal," & Environment.NewLine &
            "                    @NumAssistance," & Environment.NewLine &
            "                    @SiteWeb," & Environment.NewLine &
            "                    @NomResponsable," & Environment.NewLine &
            "                    @TelResponsable," & Environment.NewLine &
            "                    @MailResponsable," & Environment.NewLine &
            "                    @Notes," & Environment.NewLine &
                    "                    @NomEtablissement);" & Environment.NewLine &
            "        END" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@MODE='U')" & Environment.NewLine &
            "            UPDATE ref.EQUA_ETABLISSEMENT" & Environment.NewLine &
            "            SET CpCheptel=@CpCheptel," & Environment.NewLine &
            "                Cheptel=@Cheptel," & Environment.NewLine &
            "                DtDebutActivite=@DtDebutActivite," & Environment.NewLine &
            "                DtFinActivite=@DtFinActivite," & Environment.NewLine &
            "                NumServeurVocal=@NumServeurVocal," & Environment.NewLine &
            "                NumAssistance=@NumAssistance," & Environment.NewLine &
            "                SiteWeb=@SiteWeb," & Environment.NewLine &
            "                NomResponsable=@NomResponsable," & Environment.NewLine &
            "                TelResponsable=@TelResponsable," & Environment.NewLine &
            "                MailResponsable=@MailResponsable," & Environment.NewLine &
            "                Notes=@Notes," & Environment.NewLine &
            "                NomEtablissement=@NomEtablissement" & Environment.NewLine &
            "            WHERE (IdEtabEquarissage=@IdEtabEquarissage);" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@MODE='D')" & Environment.NewLine &
            "            DELETE FROM ref.EQUA_ETABLISSEMENT" & Environment.NewLine &
            "            WHERE (IdEtabEquarissage=@IdEtabEquarissage);" & Environment.NewLine &
            Environment.NewLine &
            "END")

            ' CREATE PROCEDURE fails if the name already exists, hence the drop first.
            EnqueueDropProcedure("ref.sp_getcol_EQUA_ETABLISSEMENT_All", True)
            ' Returns every row with all columns, so callers now also receive NomEtablissement,
            ' which was added earlier in this method.
            EnqueueWithInfo(
            "CREATE PROCEDURE ref.sp_getcol_EQUA_ETABLISSEMENT_All" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "  SELECT *" & Environment.NewLine &
            "  FROM ref.EQUA_ETABLISSEMENT;" & Environment.NewLine &
            "END")

            EnqueueDropProcedure("ref.sp_getUsed_EQUA_ETABLISSEMENT", True)
            ' NbUsed counts the rows in ref.EQUA_COMMUNE and ref.EQUA_DOCUMENT whose
            ' CdEtabEquarissage equals the argument. With 3 commune rows and 2 document rows it
            ' returns 5. COUNT(*) yields 0 rather than NULL when nothing matches, so the sum is
            ' never NULL, and 0 means neither table refers to that code.
            EnqueueWithInfo(
            "CREATE PROCEDURE ref.sp_getUsed_EQUA_ETABLISSEMENT" & Environment.NewLine &
            "       @CdEtabEquarissage varchar(10)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "  DECLARE @Nb AS int;" & Environment.NewLine &
            Environment.NewLine &
            "  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine &
            "           FROM ref.EQUA_COMMUNE" & Environment.NewLine &
            "           WHERE CdEtabEquarissage=@CdEtabEquarissage);" & Environment.NewLine &
            Environment.NewLine &
            "  SET @Nb=@Nb+(SELECT COUNT(*)" & Environment.NewLine &
            "               FROM ref.EQUA_DOCUMENT" & Environment.NewLine &
            "               WHERE CdEtabEquarissage=@CdEtabEquarissage);" & Environment.NewLine &
            Environment.NewLine &
            "  SELECT @Nb AS NbUsed;" & Environment.NewLine &
            Environment.NewLine &
            "END")

            EnqueueDropProcedure("ref.sp_getIncoherent_EQUA_ETABLISSEMENT", True)
            ' NbIncoherent counts the commune and document rows of the given IdEtabEquarissage
            ' that fall outside the activity period passed in. Without @DtFinActivite, only rows
            ' starting before @DtDebutActivite count. With it, rows that have no end, or that end
            ' after @DtFinActivite, count as well. Example, with activity from day 10 to day 20: a
            ' commune row from day 12 to day 18 adds 0, one from day 8 adds 1, and one from day 12
            ' with no DtFin adds 1. A row that both starts early and ends late is still counted
            ' once, because COUNT works on rows.
            EnqueueWithInfo(
            "CREATE PROCEDURE ref.sp_getIncoherent_EQUA_ETABLISSEMENT" & Environment.NewLine &
            "       @IdEtabEquarissage varchar(10)," & Environment.NewLine &
            "       @DtDebutActivite datetime," & Environment.NewLine &
            "       @DtFinActivite datetime" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     DECLARE @Nb AS int;" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@DtFinActivite is Null)" & Environment.NewLine &
            "          BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "               SET @Nb = (SELECT COUNT(*)" & Environment.NewLine &
            "               FROM ref.EQUA_COMMUNE" & Environment.NewLine &
            "               WHERE ((CdEtabEquarissage=@IdEtabEquarissage) AND (DtDebut<@DtDebutActivite)))" & Environment.NewLine &
            Environment.NewLine &
            "               SET @Nb = @Nb + (SELECT COUNT(*)" & Environment.NewLine &
            "               FROM ref.EQUA_DOCUMENT" & Environment.NewLine &
            "               WHERE ((CdEtabEquarissage=@IdEtabEquarissage) AND (DtDebValidite<@DtDebutActivite)))" & Environment.NewLine &
            Environment.NewLine &
            "          END" & Environment.NewLine &
            "     ELSE" & Environment.NewLine &
            "          BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "               SET @Nb = (SELECT COUNT(*)" & Environment.NewLine &
            "               FROM ref.EQUA_COMMUNE" & Environment.NewLine &
            "               WHERE ((CdEtabEquarissage=@IdEtabEquarissage) AND (DtDebut<@DtDebutActivite)) OR ((CdEtabEquarissage=@IdEtabEquarissage) AND ((DtFin IS NULL) OR (DtFin>@DtFinActivite))))" & Environment.NewLine &
            Environment.NewLine &
            "               SET @Nb = @Nb + (SELECT COUNT(*)" & Environment.NewLine &
            "               FROM ref.EQUA_DOCUMENT" & Environment.NewLine &
            "               WHERE ((CdEtabEquarissage=@IdEtabEquarissage) AND (DtDebValidite<@DtDebutActivite)) OR ((CdEtabEquarissage=@IdEtabEquarissage) AND ((DtFinValidite IS NULL) OR (DtFinValidite>@DtFinActivite))))" & Environment.NewLine &
            Environment.NewLine &
            "          END" & Environment.NewLine &
            Environment.NewLine &
            "     SELECT @Nb AS NbIncoherent;" & Environment.NewLine &
            Environment.NewLine &
            "END")

        End Sub

        ''' <summary>
        ''' Rebuilds ref.EQUA_COMMUNE around a new IdCommune identity key, then rewrites its
        ''' procedures to address rows by that id. The table steps form one chain: drop the key and
        ''' foreign key, rename the table to EQUA_COMMUNE_Copy, create the new table and its unique
        ''' index, copy the rows across and drop the copy. Each step relies on the state left by the
        ''' one before it.
        ''' </summary>
        Private Sub Maj_EQUA_COMMUNE()

            ' The old key constraint is dropped while the table still has its old name. Constraint
            ' names must be unique within the schema, so the new table below can only reuse
            ' EQUA_COMMUNE_pk once this one is gone.
            EnqueueDropPrimaryKey("ref.EQUA_COMMUNE", "EQUA_COMMUNE_pk", False)
            ' The foreign key is removed before the rename so that the renamed copy can be dropped
            ' once its rows have been copied back.
            EnqueueDropForeignKey("ref.EQUA_COMMUNE", "EQUA_COMMUNE_fk")

            ' Renaming rather than dropping keeps the existing rows so they can be reloaded into
            ' the rebuilt table.
            Enqueue("EXEC sp_rename N'ref.EQUA_COMMUNE', N'EQUA_COMMUNE_Copy', 'OBJECT'")

            ' IdCommune is an identity that starts at 1 and rises by 1. The four data columns are
            ' kept, and DtFin is the only nullable one. CodeInsee and CdEtabEquarissage use
            ' French_CI_AS, which is case-insensitive and accent-sensitive, so comparisons and the
            ' unique index below treat codes that differ only in letter case as equal. The
            ' clustered primary key orders the stored rows by IdCommune.
            EnqueueWithInfo(
            "CREATE TABLE ref.EQUA_COMMUNE (" & Environment.NewLine &
            "  IdCommune int IDENTITY(1, 1) NOT NULL," & Environment.NewLine &
            "  CodeInsee char(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  CdEtabEquarissage varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  DtDebut datetime NOT NULL," & Environment.NewLine &
            "  DtFin datetime NULL," & Environment.NewLine &
            "  CONSTRAINT EQUA_COMMUNE_pk PRIMARY KEY CLUSTERED (IdCommune)" & Environment.NewLine &
            "    WITH (" & Environment.NewLine &
            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
            ")" & Environment.NewLine &
            "ON [PRIMARY]")
            ' IdCommune is now only a surrogate key. This index keeps a commune, plant and start
            ' date unique, and it exists before the reload, so duplicate triples in the copied
            ' rows make the INSERT fail.
            EnqueueCreateUniqueIndex("ref.EQUA_COMMUNE", "EQUA_COMMUNE_uq", "CodeInsee, CdEtabEquarissage, DtDebut", "INDEX")

            ' There is no column list on the target, so the four selected columns fill the
            ' non-identity columns in table order. IdCommune is numbered anew from 1, and ids from
            ' before the rebuild are not kept.
            EnqueueWithInfo(
            "INSERT INTO ref.EQUA_COMMUNE" & Environment.NewLine &
            "SELECT CodeInsee,CdEtabEquarissage,DtDebut,DtFin" & Environment.NewLine &
            "FROM ref.EQUA_COMMUNE_Copy;")
            ' The copy is dropped only after the INSERT, so the data survives until it has been
            ' reloaded.
            EnqueueDropTable("ref.EQUA_COMMUNE_Copy", True)


            ' Keyed on IdCommune. 'I' lets the identity pick the id and returns it through the
            ' OUTPUT parameter from SCOPE_IDENTITY(), which ignores identity values created in
            ' other scopes such as triggers. 'U' and 'D' act on the single row with that id; an id
            ' that matches nothing changes no row and raises no error. 'U' may change CodeInsee,
            ' CdEtabEquarissage and DtDebut, so it fails on EQUA_COMMUNE_uq if that triple already
            ' exists. The procedure is altered after the rebuild, so the IdCommune column already
            ' exists when it is checked.
            EnqueueWithInfo(
            "ALTER PROCEDURE ref.Action_EQUA_COMMUNE" & Environment.NewLine &
            "       @MODE char(1)," & Environment.NewLine &
            "       @IdCommune int OUTPUT," & Environment.NewLine &
            "       @CodeInsee char(5)," & Environment.NewLine &
            "       @CdEtabEquarissage varchar(10)," & Environment.NewLine &
            "       @DtDebut datetime," & Environment.NewLine &
            "       @DtFin datetime" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "     IF (@MODE='I')" & Environment.NewLine &
            "        BEGIN" & Environment.NewLine &
            "            INSERT INTO ref.EQUA_COMMUNE" & Environment.NewLine &
            "                   (CodeInsee," & Environment.NewLine &
            "                    CdEtabEquarissage," & Environment.NewLine &
            "                    DtDebut," & Environment.NewLine &
            "                    DtFin)" & Environment.NewLine &
            "            VALUES" & Environment.NewLine &
            "                   (@CodeInsee," & Environment.NewLine &
            "                    @CdEtabEquarissage," & Environment.NewLine &
            "                    @DtDebut," & Environment.NewLine &
            "                    @DtFin);" & Environment.NewLine &
            "            SET @IdCommune = SCOPE_IDENTITY();" & Environment.NewLine &
            "        END" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@MODE='U')" & Environment.NewLine &
            "            UPDATE ref.EQUA_COMMUNE" & Environment.NewLine &
            "            SET CodeInsee=@CodeInsee," & Environment.NewLine &
            "                CdEtabEquarissage=@CdEtabEquarissage," & Environment.NewLine &
            "                DtDebut=@DtDebut," & Environment.NewLine &
            "                DtFin=@DtFin" & Environment.NewLine &
            "            WHERE IdCommune=@IdCommune;" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@MODE='D')" & Environment.NewLine &
            "            DELETE FROM ref.EQUA_COMMUNE" & Environment.NewLine &
            "            WHERE IdCommune=@IdCommune;" & Environment.NewLine &
            Environment.NewLine &
            "END")

            EnqueueDropProcedure("ref.sp_get_EQUA_COMMUNE", True)
            ' IdCommune is the primary key, so at most one row is returned.
            EnqueueWithInfo(
            "CREATE PROCEDURE ref.sp_get_EQUA_COMMUNE_Id" & Environment.NewLine &
            "       @IdCommune int" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "  SELECT *" & Environment.NewLine &
            "  FROM ref.EQUA_COMMUNE" & Environment.NewLine &
            "  WHERE IdCommune=@IdCommune;" & Environment.NewLine &
            "END")

            ' The recreated procedure returns a single unnamed count(*) column, so callers read it
            ' by position rather than by name.
            EnqueueDropProcedure("ref.sp_getchevauchement_EQUA_COMMUNE", True)
            ' Checks overlap for one CodeInsee across every CdEtabEquarissage. A null @IdCommune
            ' becomes -1, which no identity starting at 1 can equal, so on insert no row is
            ' excluded, while on update the edited row is left out. With no @DtFin, only rows that
            ' start and end before @DtDebut escape the count. With @DtFin, a row counts when it
            ' starts on or before @DtFin and either ends on or after @DtDebut or has no end.
            ' Example, against a row from day 10 to day 20: a new period from 15 to 25 gives 1,
            ' and one from 21 to 30 gives 0.
            EnqueueWithInfo(
            "CREATE PROCEDURE ref.sp_getchevauchement_EQUA_COMMUNE" & Environment.NewLine &
            "       @IdCommune int," & Environment.NewLine &
            "       @DtDebut datetime," & Environment.NewLine &
            "       @DtFin datetime," & Environment.NewLine &
            "       @CodeInsee char(5)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@IdCommune Is Null) SET @IdCommune=-1;" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@DtFin is Null)" & Environment.NewLine &
            "          BEGIN" & Environment.NewLine &
            "               SELECT count(*)" & Environment.NewLine &
            "               FROM ref.EQUA_COMMUNE" & Environment.NewLine &
            "               WHERE ((IdCommune<>@IdCommune) AND (CodeInsee=@CodeInsee) AND (DtDebut>=@DtDebut))" & Environment.NewLine &
            "                  OR ((IdCommune<>@IdCommune) AND (CodeInsee=@CodeInsee) AND (DtFin>=@DtDebut))" & Environment.NewLine &
            "                  OR ((IdCommune<>@IdCommune) AND (CodeInsee=@CodeInsee) AND (DtFin Is Null))" & Environment.NewLine &
            "          END" & Environment.NewLine &
            "     ELSE" & Environment.NewLine &
            "          BEGIN" & Environment.NewLine &
            "               SELECT count(*)" & Environment.NewLine &
            "               FROM ref.EQUA_COMMUNE" & Environment.NewLine &
            "               WHERE ((IdCommune<>@IdCommune) AND (CodeInsee=@CodeInsee) AND (DtDebut<=@DtFin) AND (DtFin>=@DtDebut) )" & Environment.NewLine &
            "                  OR ((IdCommune<>@IdCommune) AND (CodeInsee=@CodeInsee) AND (DtDebut<=@DtFin) AND (DtFin Is Null))" & Environment.NewLine &
            "          END" & Environment.NewLine &
            Environment.NewLine &
            "END")

            EnqueueDropProcedure("ref.sp_getIncoherent_EQUA_COMMUNE", True)
            ' NbIncoherent counts the ref.EQUA_ETABLISSEMENT rows whose IdEtabEquarissage equals
            ' @CdEtabEquarissage and that pass the date tests. With no @DtFin, a row counts when
            ' DtDebutActivite is on or after @DtDebut. With @DtFin, a row also counts when
            ' DtFinActivite is null or on or before @DtFin. Example with @DtDebut on day 10: a row
            ' whose activity starts on day 10 counts, because the comparison includes equality.
            EnqueueWithInfo(
            "CREATE PROCEDURE ref.sp_getIncoherent_EQUA_COMMUNE" & Environment.NewLine &
            "       @CdEtabEquarissage varchar(10)," & Environment.NewLine &
            "       @DtDebut datetime," & Environment.NewLine &
            "       @DtFin datetime" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     DECLARE @Nb AS int;" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@DtFin is Null)" & Environment.NewLine &
            "          BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "               SET @Nb = (SELECT COUNT(*)" & Environment.NewLine &
            "               FROM ref.EQUA_ETABLISSEMENT" & Environment.NewLine &
            "               WHERE ((IdEtabEquarissage=@CdEtabEquarissage) AND (DtDebutActivite>=@DtDebut)))" & Environment.NewLine &
            Environment.NewLine &
            "          END" & Environment.NewLine &
            "     ELSE" & Environment.NewLine &
            "          BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "               SET @Nb = (SELECT COUNT(*)" & Environment.NewLine &
            "               FROM ref.EQUA_ETABLISSEMENT" & Environment.NewLine &
            "               WHERE ((IdEtabEquarissage=@CdEtabEquarissage) AND (DtDebutActivite>=@DtDebut)) OR ((IdEtabEquarissage=@CdEtabEquarissage) AND ((DtFinActivite IS NULL) OR (DtFinActivite<=@DtFin))))" & Environment.NewLine &
            Environment.NewLine &
            "          END" & Environment.NewLine &
            Environment.NewLine &
            "     SELECT @Nb AS NbIncoherent;" & Environment.NewLine &
            Environment.NewLine &
            "END")

        End Sub

        ''' <summary>
        ''' Queues an altered write procedure and a recreated coherence check, and leaves the
        ''' ref.EQUA_DOCUMENT table itself unchanged.
        ''' </summary>
        Private Sub Maj_EQUA_DOCUMENT()
            ' Uses the same @MODE dispatch as the other Action procedures. @IdDocument is an
            ' output for 'I', set from SCOPE_IDENTITY(), and serves as the key for 'U' and 'D'.
            ' 'U' rewrites every listed column, so a NULL argument is written as NULL. Text longer
            ' than a declared parameter length, such as 250 for @Notes, is cut to that length when
            ' passed to the procedure.
            EnqueueWithInfo(
            "ALTER PROCEDURE ref.Action_EQUA_DOCUMENT" & Environment.NewLine &
            "       @MODE char(1)," & Environment.NewLine &
            "       @IdDocument int OUTPUT," & Environment.NewLine &
            "       @CdEtabEquarissage varchar(10)," & Environment.NewLine &
            "       @NomDocument varchar(100)," & Environment.NewLine &
            "       @CheminDocument varchar(255)," & Environment.NewLine &
            "       @DtDebValidite datetime," & Environment.NewLine &
            "       @DtFinValidite datetime," & Environment.NewLine &
            "       @Notes varchar(250)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "     IF (@MODE='I')" & Environment.NewLine &
            "        BEGIN" & Environment.NewLine &
            "            INSERT INTO ref.EQUA_DOCUMENT" & Environment.NewLine &
            "                   (CdEtabEquarissage," & Environment.NewLine &
            "                    NomDocument," & Environment.NewLine &
            "                    CheminDocument," & Environment.NewLine &
            "                    DtDebValidite," & Environment.NewLine &
            "                    DtFinValidite," & Environment.NewLine &
            "                    Notes)" & Environment.NewLine &
            "            VALUES" & Environment.NewLine &
            "                   (@CdEtabEquarissage," & Environment.NewLine &
            "                    @NomDocument," & Environment.NewLine &
            "                    @CheminDocument," & Environment.NewLine &
            "                    @DtDebValidite," & Environment.NewLine &
            "                    @DtFinValidite," & Environment.NewLine &
            "                    @Notes);" & Environment.NewLine &
            "            SET @IdDocument = SCOPE_IDENTITY();" & Environment.NewLine &
            "        END" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@MODE='U')" & Environment.NewLine &
            "            UPDATE ref.EQUA_DOCUMENT" & Environment.NewLine &
            "            SET CdEtabEquarissage=@CdEtabEquarissage," & Environment.NewLine &
            "                NomDocument=@NomDocument," & Environment.NewLine &
            "                CheminDocument=@CheminDocument," & Environment.NewLine &
            "                DtDebValidite=@DtDebValidite," & Environment.NewLine &
            "                DtFinValidite=@DtFinValidite," & Environment.NewLine &
            "                Notes=@Notes" & Environment.NewLine &
            "            WHERE (IdDocument=@IdDocument);" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@MODE='D')" & Environment.NewLine &
            "            DELETE FROM ref.EQUA_DOCUMENT" & Environment.NewLine &
            "            WHERE (IdDocument=@IdDocument);" & Environment.NewLine &
            Environment.NewLine &
            "END")

            EnqueueDropProcedure("ref.sp_getIncoherent_EQUA_DOCUMENT", True)
            ' Applies the same EQUA_ETABLISSEMENT tests as sp_getIncoherent_EQUA_COMMUNE, with
            ' @DtDebutValidite and @DtFinValidite in place of @DtDebut and @DtFin. For the same
            ' code and dates, the two procedures therefore return the same count. The parameter is
            ' named @DtDebutValidite although the table column is DtDebValidite, and callers
            ' passing named arguments must use the declared name.
            EnqueueWithInfo(
            "CREATE PROCEDURE ref.sp_getIncoherent_EQUA_DOCUMENT" & Environment.NewLine &
            "       @CdEtabEquarissage varchar(10)," & Environment.NewLine &
            "       @DtDebutValidite datetime," & Environment.NewLine &
            "       @DtFinValidite datetime" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     DECLARE @Nb AS int;" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@DtFinValidite is Null)" & Environment.NewLine &
            "          BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "               SET @Nb = (SELECT COUNT(*)" & Environment.NewLine &
            "               FROM ref.EQUA_ETABLISSEMENT" & Environment.NewLine &
            "               WHERE ((IdEtabEquarissage=@CdEtabEquarissage) AND (DtDebutActivite>=@DtDebutValidite)))" & Environment.NewLine &
            Environment.NewLine &
            "          END" & Environment.NewLine &
            "     ELSE" & Environment.NewLine &
            "          BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "               SET @Nb = (SELECT COUNT(*)" & Environment.NewLine &
            "               FROM ref.EQUA_ETABLISSEMENT" & Environment.NewLine &
            "               WHERE ((IdEtabEquarissage=@CdEtabEquarissage) AND (DtDebutActivite>=@DtDebutValidite)) OR ((IdEtabEquarissage=@CdEtabEquarissage) AND ((DtFinActivite IS NULL) OR (DtFinActivite<=@DtFinValidite))))" & Environment.NewLine &
            Environment.NewLine &
            "          END" & Environment.NewLine &
            Environment.NewLine &
            "     SELECT @Nb AS NbIncoherent;" & Environment.NewLine &
            Environment.NewLine &
            "END")


        End Sub

    End Class

End Namespace
