' Rebuilds three reference tables in the ref schema and their stored procedures, then links them
' with foreign keys. The tables hold establishments, documents tied to an establishment, and
' commune-to-establishment assignments. FillSqlCommands fixes the order of work: each Create_
' helper queues drops of its procedures and table, then queues the CREATE TABLE, then one CREATE
' PROCEDURE per accessor. The two foreign keys are queued last, once all three tables exist.
' Nothing runs here directly: every statement is queued through the inherited Enqueue methods, and
' the base updater runs the queue.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
  ''' <summary>
  ''' Queues the SQL for one schema step, passing 45 and 46 to its base; the class is sealed and
  ''' visible only inside its assembly.
  ''' </summary>
  Friend NotInheritable Class Version0045To0046Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Takes no arguments, so every instance is configured the same way.
    ''' </summary>
    Public Sub New()
      ' Gives the base a fresh worker from EdeDataWorker.NewInstance and a new EdeDataChecker,
      ' plus the pair 45, 46 that matches the version step in the class name.
      MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 45, 46)
    End Sub

    ''' <summary>
    ''' Fills the base updater's command queue, and the call order matters. The foreign keys at the
    ''' end name columns in all three tables, so they must follow the three Create_ calls. Moving
    ''' them earlier would queue constraints against tables that the later drop and create
    ''' statements remove.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' Establishments go first because they are the parent table that both foreign keys below
      ' point to.
      Create_EQUA_ETABLISSEMENT()
      Create_EQUA_DOCUMENT()
      Create_EQUA_COMMUNE()
      ' Ties each document's CdEtabEquarissage to the primary key of ref.EQUA_ETABLISSEMENT. With
      ' both NO ACTION rules, SQL Server rejects deleting an establishment, or changing its Id,
      ' while any document still refers to it.
      EnqueueCreateForeignKey("ref.EQUA_DOCUMENT", "EQUA_DOCUMENT_fk", "CdEtabEquarissage", "ref.EQUA_ETABLISSEMENT", "IdEtabEquarissage", "NO ACTION", "NO ACTION")
      ' Gives commune assignments the same NO ACTION link, so an establishment that still has
      ' communes cannot be deleted until those rows are removed.
      EnqueueCreateForeignKey("ref.EQUA_COMMUNE", "EQUA_COMMUNE_fk", "CdEtabEquarissage", "ref.EQUA_ETABLISSEMENT", "IdEtabEquarissage", "NO ACTION", "NO ACTION")
    End Sub

#Region "Create table/procedures methods"

    ''' <summary>
    ''' Queues the establishment table and its three procedures. The procedures are dropped before
    ''' the table and recreated after it, so the new procedures compile against the new column list.
    ''' </summary>
    Private Sub Create_EQUA_ETABLISSEMENT()
      ' Each procedure is dropped by its full ref-qualified name, the same name the CREATE
      ' PROCEDURE statements below use.
      EnqueueDropProcedure("ref.Action_EQUA_ETABLISSEMENT", True)
      EnqueueDropProcedure("ref.sp_get_EQUA_ETABLISSEMENT_Id", True)
      EnqueueDropProcedure("ref.sp_getcol_EQUA_ETABLISSEMENT_DtActif", True)
      EnqueueDropTable("ref.EQUA_ETABLISSEMENT", True)

      ' IdEtabEquarissage is a caller-supplied varchar(10) key, not an identity. Under the
      ' French_CI_AS collation, keys that differ only by letter case compare equal, so they
      ' collide on the primary key, while accented and unaccented forms stay distinct. CpCheptel
      ' and Cheptel are fixed-width char columns, so shorter values come back space-padded to 2
      ' and 8 characters. DtFinActivite is nullable, and the date-range procedure below reads a
      ' null end date as an open-ended period.
      EnqueueWithInfo("CREATE TABLE ref.EQUA_ETABLISSEMENT (" & Environment.NewLine & _
                         "  IdEtabEquarissage varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                         "  CpCheptel char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                         "  Cheptel char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                         "  DtDebutActivite datetime NOT NULL," & Environment.NewLine & _
                         "  DtFinActivite datetime NULL," & Environment.NewLine & _
                         "  NumServeurVocal varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                         "  NumAssistance varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                         "  SiteWeb varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                         "  NomResponsable varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                         "  TelResponsable varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                         "  MailResponsable varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                         "  Notes varchar(1000) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                         "  CONSTRAINT EQUA_ETABLISSEMENT_pk PRIMARY KEY CLUSTERED (IdEtabEquarissage)" & Environment.NewLine & _
                         "    WITH (" & Environment.NewLine & _
                         "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine & _
                         "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine & _
                         ")" & Environment.NewLine & _
                         "ON [PRIMARY]")

      ' One procedure handles inserts, updates and deletes, chosen by @MODE: 'I' inserts all
      ' columns, 'U' rewrites every non-key column of the row with the given Id, and 'D' deletes
      ' that row. The three IF blocks are separate rather than chained, but a char(1) can match
      ' only one of them. Any other value, or a null mode, runs no statement and raises no error.
      ' Every parameter is required, even for 'D', which reads only @IdEtabEquarissage.
      EnqueueWithInfo("CREATE PROCEDURE ref.Action_EQUA_ETABLISSEMENT" & Environment.NewLine & _
                         "       @MODE char(1)," & Environment.NewLine & _
                         "       @IdEtabEquarissage varchar(10)," & Environment.NewLine & _
                         "       @CpCheptel char(2)," & Environment.NewLine & _
                         "       @Cheptel char(8)," & Environment.NewLine & _
                         "       @DtDebutActivite datetime," & Environment.NewLine & _
                         "       @DtFinActivite datetime," & Environment.NewLine & _
                         "       @NumServeurVocal varchar(20)," & Environment.NewLine & _
                         "       @NumAssistance varchar(20)," & Environment.NewLine & _
                         "       @SiteWeb varchar(100)," & Environment.NewLine & _
                         "       @NomResponsable varchar(100)," & Environment.NewLine & _
                         "       @TelResponsable varchar(20)," & Environment.NewLine & _
                         "       @MailResponsable varchar(50)," & Environment.NewLine & _
                         "       @Notes varchar(1000)" & Environment.NewLine & _
                         "AS" & Environment.NewLine & _
                         "BEGIN" & Environment.NewLine & _
                         "     IF (@MODE='I')" & Environment.NewLine & _
                         "        BEGIN" & Environment.NewLine & _
                         "            INSERT INTO ref.EQUA_ETABLISSEMENT" & Environment.NewLine & _
                         "                   (IdEtabEquarissage," & Environment.NewLine & _
                         "                    CpCheptel," & Environment.NewLine & _
                         "                    Cheptel," & Environment.NewLine & _
                         "                    DtDebutActivite," & Environment.NewLine & _
                         "                    DtFinActivite," & Environment.NewLine & _
                         "                    NumServeurVocal," & Environment.NewLine & _
                         "                    NumAssistance," & Environment.NewLine & _
                         "                    SiteWeb," & Environment.NewLine & _
                         "                    NomResponsable," & Environment.NewLine & _
                         "                    TelResponsable," & Environment.NewLine & _
                         "                    MailResponsable," & Environment.NewLine & _
                         "                    Notes)" & Environment.NewLine & _
                         "            VALUES" & Environment.NewLine & _
                         "                   (@IdEtabEquarissage," & Environment.NewLine & _
                         "                    @CpCheptel," & Environment.NewLine & _
                         "                    @Cheptel," & Environment.NewLine & _
                         "                    @DtDebutActivite," & Environment.NewLine & _
                         "                    @DtFinActivite," & Environment.NewLine & _
                         "                    @NumServeurVocal," & Environment.NewLine & _
                         "                    @NumAssistance," & Environment.NewLine & _
                         "                    @SiteWeb," & Environment.NewLine & _
                         "                    @NomResponsable," & Environment.NewLine & _
                         "                    @TelResponsable," & Environment.NewLine & _
                         "                    @MailResponsable," & Environment.NewLine & _
                         "                    @Notes);" & Environment.NewLine & _
                         "        END" & Environment.NewLine & _
                         Environment.NewLine & _
                         "     IF (@MODE='U')" & Environment.NewLine & _
                         "            UPDATE ref.EQUA_ETABLISSEMENT" & Environment.NewLine & _
                         "            SET CpCheptel=@CpCheptel," & Environment.NewLine & _
                         "                Cheptel=@Cheptel," & Environment.NewLine & _
                         "                DtDebutActivite=@DtDebutActivite," & Environment.NewLine & _
                         "                DtFinActivite=@DtFinActivite," & Environment.NewLine & _
                         "                NumServeurVocal=@NumServeurVocal," & Environment.NewLine & _
                         "                NumAssistance=@NumAssistance," & Environment.NewLine & _
                         "                SiteWeb=@SiteWeb," & Environment.NewLine & _
                         "                NomResponsable=@NomResponsable," & Environment.NewLine & _
                         "                TelResponsable=@TelResponsable," & Environment.NewLine & _
                         "                MailResponsable=@MailResponsable," & Environment.NewLine & _
                         "                Notes=@Notes" & Environment.NewLine & _
                         "            WHERE (IdEtabEquarissage=@IdEtabEquarissage);" & Environment.NewLine & _
                         Environment.NewLine & _
                         "     IF (@MODE='D')" & Environment.NewLine & _
                         "            DELETE FROM ref.EQUA_ETABLISSEMENT" & Environment.NewLine & _
                         "            WHERE (IdEtabEquarissage=@IdEtabEquarissage);" & Environment.NewLine & _
                         Environment.NewLine & _
                         "END")

      ' Looks up one establishment by its key. Because the key is the primary key, the result has
      ' zero or one row, and SELECT * hands back columns in table order.
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_get_EQUA_ETABLISSEMENT_Id" & Environment.NewLine & _
                         "       @IdEtabEquarissage varchar(10)" & Environment.NewLine & _
                         "AS" & Environment.NewLine & _
                         "BEGIN" & Environment.NewLine & _
                         "  SELECT *" & Environment.NewLine & _
                         "  FROM ref.EQUA_ETABLISSEMENT" & Environment.NewLine & _
                         "  WHERE IdEtabEquarissage=@IdEtabEquarissage;" & Environment.NewLine & _
                         "END")

      ' Returns the establishments active at @DtActif over a half-open period: the start date is
      ' included and the end date excluded. For a row starting on day D and ending on day D+30, D
      ' and D+29 match but D+30 does not. A row with a null DtFinActivite matches any date from
      ' its start onward.
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_getcol_EQUA_ETABLISSEMENT_DtActif" & Environment.NewLine & _
                         "       @DtActif datetime" & Environment.NewLine & _
                         "AS" & Environment.NewLine & _
                         "BEGIN" & Environment.NewLine & _
                         "  SELECT *" & Environment.NewLine & _
                         "  FROM ref.EQUA_ETABLISSEMENT" & Environment.NewLine & _
                         "  WHERE ((DtDebutActivite<=@DtActif)" & Environment.NewLine & _
                         "     AND ((DtFinActivite IS NULL) OR (DtFinActivite>@DtActif))" & Environment.NewLine & _
                         "        );" & Environment.NewLine & _
                         "END")

    End Sub

    ''' <summary>
    ''' Queues the document table and five procedures in the same drop-then-create order. The
    ''' document table gets its own key and a CdEtabEquarissage column that the foreign key in
    ''' FillSqlCommands later points at the establishment table.
    ''' </summary>
    Private Sub Create_EQUA_DOCUMENT()
      EnqueueDropProcedure("ref.Action_EQUA_DOCUMENT", True)
      EnqueueDropProcedure("ref.sp_get_EQUA_DOCUMENT_Id", True)
      EnqueueDropProcedure("ref.sp_getcol_EQUA_DOCUMENT_All", True)
      EnqueueDropProcedure("ref.sp_getcol_EQUA_DOCUMENT_Etab", True)
      EnqueueDropProcedure("ref.sp_getcol_EQUA_DOCUMENT_EtabDtActif", True)
      ' The table is dropped only after all five of its procedures have been queued for dropping.
      EnqueueDropTable("ref.EQUA_DOCUMENT", True)

      ' IdDocument is IDENTITY(1, 1), so SQL Server numbers rows 1, 2, 3 and so on, and callers
      ' never supply the key on insert. CdEtabEquarissage is declared like IdEtabEquarissage,
      ' varchar(10) with the same collation, so the two columns can be joined. DtFinValidite is
      ' nullable so a document can stay valid indefinitely.
      EnqueueWithInfo("CREATE TABLE ref.EQUA_DOCUMENT (" & Environment.NewLine & _
                         "  IdDocument int IDENTITY(1, 1) NOT NULL," & Environment.NewLine & _
                         "  CdEtabEquarissage varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                         "  NomDocument varchar(100) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                         "  CheminDocument varchar(255) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                         "  DtDebValidite datetime NOT NULL," & Environment.NewLine & _
                         "  DtFinValidite datetime NULL," & Environment.NewLine & _
                         "  Notes varchar(250) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                         "  CONSTRAINT EQUA_DOCUMENT_pk PRIMARY KEY CLUSTERED (IdDocument)" & Environment.NewLine & _
                         "    WITH (" & Environment.NewLine & _
                         "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine & _
                         "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine & _
                         ")" & Environment.NewLine & _
                         "ON [PRIMARY]")

      ' Uses the same @MODE dispatch as the establishment procedure, but @IdDocument is an OUTPUT
      ' parameter used both ways. On 'I' the value passed in is ignored, and SCOPE_IDENTITY()
      ' returns the key just generated by this insert, so the caller can read the new Id from the
      ' parameter. On 'U' and 'D' the value passed in selects the row to change. 'U' can also move
      ' a document to another establishment by rewriting CdEtabEquarissage.
      EnqueueWithInfo("CREATE PROCEDURE ref.Action_EQUA_DOCUMENT" & Environment.NewLine & _
                         "       @MODE char(1)," & Environment.NewLine & _
                         "       @IdDocument int OUTPUT," & Environment.NewLine & _
                         "       @CdEtabEquarissage varchar(10)," & Environment.NewLine & _
                         "       @NomDocument varchar(100)," & Environment.NewLine & _
                         "       @CheminDocument varchar(255)," & Environment.NewLine & _
                         "       @DtDebValidite datetime," & Environment.NewLine & _
                         "       @DtFinValidite datetime," & Environment.NewLine & _
                         "       @Notes varchar(250)" & Environment.NewLine & _
                         "AS" & Environment.NewLine & _
                         "BEGIN" & Environment.NewLine & _
                         "     IF (@MODE='I')" & Environment.NewLine & _
                         "        BEGIN" & Environment.NewLine & _
                         "            INSERT INTO ref.EQUA_DOCUMENT" & Environment.NewLine & _
                         "                   (CdEtabEquarissage," & Environment.NewLine & _
                         "                    NomDocument," & Environment.NewLine & _
                         "                    CheminDocument," & Environment.NewLine & _
                         "                    DtDebValidite," & Environment.NewLine & _
                         "                    DtFinValidite," & Environment.NewLine & _
                         "                    Notes)" & Environment.NewLine & _
                         "            VALUES" & Environment.NewLine & _
                         "                   (@CdEtabEquarissage," & Environment.NewLine & _
                         "                    @NomDocument," & Environment.NewLine & _
                         "                    @CheminDocument," & Environment.NewLine & _
                         "                    @DtDebValidite," & Environment.NewLine & _
                         "                    @DtFinValidite," & Environment.NewLine & _
                         "                    @Notes);" & Environment.NewLine & _
                         "            SET @IdDocument = SCOPE_IDENTITY();" & Environment.NewLine & _
                         "        END" & Environment.NewLine & _
                         Environment.NewLine & _
                         "     IF (@MODE='U')" & Environment.NewLine & _
                         "            UPDATE ref.EQUA_DOCUMENT" & Environment.NewLine & _
                         "            SET CdEtabEquarissage=@CdEtabEquarissage," & Environment.NewLine & _
                         "                NomDocument=@NomDocument," & Environment.NewLine & _
                         "                CheminDocument=@CheminDocument," & Environment.NewLine & _
                         "                DtDebValidite=@DtDebValidite," & Environment.NewLine & _
                         "                DtFinValidite=@DtFinValidite," & Environment.NewLine & _
                         "                Notes=@Notes" & Environment.NewLine & _
                         "            WHERE (IdDocument=@IdDocument);" & Environment.NewLine & _
                         Environment.NewLine & _
                         "     IF (@MODE='D')" & Environment.NewLine & _
                         "            DELETE FROM ref.EQUA_DOCUMENT" & Environment.NewLine & _
                         "            WHERE (IdDocument=@IdDocument);" & Environment.NewLine & _
                         Environment.NewLine & _
                         "END")

      ' Looks up one document by its identity key, returning zero or one row.
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_get_EQUA_DOCUMENT_Id" & Environment.NewLine & _
                         "       @IdDocument int" & Environment.NewLine & _
                         "AS" & Environment.NewLine & _
                         "BEGIN" & Environment.NewLine & _
                         "  SELECT *" & Environment.NewLine & _
                         "  FROM ref.EQUA_DOCUMENT" & Environment.NewLine & _
                         "  WHERE IdDocument=@IdDocument;" & Environment.NewLine & _
                         "END")

      ' Returns every document with no filter and no ORDER BY, so row order is not guaranteed.
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_getcol_EQUA_DOCUMENT_All" & Environment.NewLine & _
                         "AS" & Environment.NewLine & _
                         "BEGIN" & Environment.NewLine & _
                         "  SELECT *" & Environment.NewLine & _
                         "  FROM ref.EQUA_DOCUMENT;" & Environment.NewLine & _
                         "END")

      ' Returns all documents of one establishment, whatever their validity dates, in no
      ' guaranteed order.
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_getcol_EQUA_DOCUMENT_Etab" & Environment.NewLine & _
                         "       @CdEtabEquarissage varchar(10)" & Environment.NewLine & _
                         "AS" & Environment.NewLine & _
                         "BEGIN" & Environment.NewLine & _
                         "  SELECT *" & Environment.NewLine & _
                         "  FROM ref.EQUA_DOCUMENT" & Environment.NewLine & _
                         "  WHERE (CdEtabEquarissage=@CdEtabEquarissage);" & Environment.NewLine & _
                         "END")

      ' Combines the establishment filter with the same half-open validity test used for
      ' establishments. DtDebValidite must be on or before @DtActif, and DtFinValidite must be
      ' null or strictly after it. A document whose validity ends exactly at @DtActif is therefore
      ' left out.
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_getcol_EQUA_DOCUMENT_EtabDtActif" & Environment.NewLine & _
                         "       @CdEtabEquarissage varchar(10)," & Environment.NewLine & _
                         "       @DtActif datetime" & Environment.NewLine & _
                         "AS" & Environment.NewLine & _
                         "BEGIN" & Environment.NewLine & _
                         "  SELECT *" & Environment.NewLine & _
                         "  FROM ref.EQUA_DOCUMENT" & Environment.NewLine & _
                         "  WHERE ((CdEtabEquarissage=@CdEtabEquarissage)" & Environment.NewLine & _
                         "     AND (DtDebValidite<=@DtActif)" & Environment.NewLine & _
                         "     AND ((DtFinValidite IS NULL) OR (DtFinValidite>@DtActif))" & Environment.NewLine & _
                         "        );" & Environment.NewLine & _
                         "END")

    End Sub

    ''' <summary>
    ''' Queues the commune assignment table and its seven procedures in the same drop-then-create
    ''' order. The one procedure that returns a single row by full key uses sp_get_EQUA_COMMUNE with
    ''' no suffix, and that is the name dropped here.
    ''' </summary>
    Private Sub Create_EQUA_COMMUNE()
      EnqueueDropProcedure("ref.Action_EQUA_COMMUNE", True)
      EnqueueDropProcedure("ref.sp_get_EQUA_COMMUNE", True)
      EnqueueDropProcedure("ref.sp_get_EQUA_COMMUNE_CommuneDt", True)
      EnqueueDropProcedure("ref.sp_getcol_EQUA_COMMUNE_All", True)
      EnqueueDropProcedure("ref.sp_getcol_EQUA_COMMUNE_CommuneAll", True)
      EnqueueDropProcedure("ref.sp_getcol_EQUA_COMMUNE_EtabAll", True)
      EnqueueDropProcedure("ref.sp_getcol_EQUA_COMMUNE_EtabDt", True)
      EnqueueDropTable("ref.EQUA_COMMUNE", True)

      ' The primary key spans CodeInsee, CdEtabEquarissage and DtDebut. A commune can therefore
      ' appear under several establishments, and under one establishment with several start dates.
      ' Nothing in the table stops those periods from overlapping, so a date query for one commune
      ' may return more than one row. CodeInsee is char(5), so values shorter than five characters
      ' are space-padded.
      EnqueueWithInfo("CREATE TABLE ref.EQUA_COMMUNE (" & Environment.NewLine & _
                         "  CodeInsee char(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                         "  CdEtabEquarissage varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                         "  DtDebut datetime NOT NULL," & Environment.NewLine & _
                         "  DtFin datetime NULL," & Environment.NewLine & _
                         "  CONSTRAINT EQUA_COMMUNE_pk PRIMARY KEY CLUSTERED (CodeInsee, CdEtabEquarissage, DtDebut)" & Environment.NewLine & _
                         "    WITH (" & Environment.NewLine & _
                         "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine & _
                         "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine & _
                         ")" & Environment.NewLine & _
                         "ON [PRIMARY]")

      ' Uses the same I/U/D dispatch, with no identity and no output value. The 'U' branch sets
      ' the three key columns to the same parameters its WHERE clause matches on, so in effect
      ' only DtFin changes. To move a period to another start date or establishment, delete the
      ' row with 'D' and insert a new one with 'I'.
      EnqueueWithInfo("CREATE PROCEDURE ref.Action_EQUA_COMMUNE" & Environment.NewLine & _
                         "       @MODE char(1)," & Environment.NewLine & _
                         "       @CodeInsee char(5)," & Environment.NewLine & _
                         "       @CdEtabEquarissage varchar(10)," & Environment.NewLine & _
                         "       @DtDebut datetime," & Environment.NewLine & _
                         "       @DtFin datetime" & Environment.NewLine & _
                         "AS" & Environment.NewLine & _
                         "BEGIN" & Environment.NewLine & _
                         "     IF (@MODE='I')" & Environment.NewLine & _
                         "        BEGIN" & Environment.NewLine & _
                         "            INSERT INTO ref.EQUA_COMMUNE" & Environment.NewLine & _
                         "                   (CodeInsee," & Environment.NewLine & _
                         "                    CdEtabEquarissage," & Environment.NewLine & _
                         "                    DtDebut," & Environment.NewLine & _
                         "                    DtFin)" & Environment.NewLine & _
                         "            VALUES" & Environment.NewLine & _
                         "                   (@CodeInsee," & Environment.NewLine & _
                         "                    @CdEtabEquarissage," & Environment.NewLine & _
                         "                    @DtDebut," & Environment.NewLine & _
                         "                    @DtFin);" & Environment.NewLine & _
                         "        END" & Environment.NewLine & _
                         Environment.NewLine & _
                         "     IF (@MODE='U')" & Environment.NewLine & _
                         "            UPDATE ref.EQUA_COMMUNE" & Environment.NewLine & _
                         "            SET CodeInsee=@CodeInsee," & Environment.NewLine & _
                         "                CdEtabEquarissage=@CdEtabEquarissage," & Environment.NewLine & _
                         "                DtDebut=@DtDebut," & Environment.NewLine & _
                         "                DtFin=@DtFin" & Environment.NewLine & _
                         "            WHERE ((CodeInsee=@CodeInsee) AND (CdEtabEquarissage=@CdEtabEquarissage) AND (DtDebut=@DtDebut));" & Environment.NewLine & _
                         Environment.NewLine & _
                         "     IF (@MODE='D')" & Environment.NewLine & _
                         "            DELETE FROM ref.EQUA_COMMUNE" & Environment.NewLine & _
                         "            WHERE ((CodeInsee=@CodeInsee) AND (CdEtabEquarissage=@CdEtabEquarissage) AND (DtDebut=@DtDebut));" & Environment.NewLine & _
                         Environment.NewLine & _
                         "END")

      ' Fetches one assignment by the full three-part key. Matching DtDebut exactly means the
      ' caller must pass the stored datetime, including its time part.
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_get_EQUA_COMMUNE" & Environment.NewLine & _
                         "       @CodeInsee char(5)," & Environment.NewLine & _
                         "       @CdEtabEquarissage varchar(10)," & Environment.NewLine & _
                         "       @DtDebut datetime" & Environment.NewLine & _
                         "AS" & Environment.NewLine & _
                         "BEGIN" & Environment.NewLine & _
                         "  SELECT *" & Environment.NewLine & _
                         "  FROM ref.EQUA_COMMUNE" & Environment.NewLine & _
                         "  WHERE ((CodeInsee=@CodeInsee) AND (CdEtabEquarissage=@CdEtabEquarissage) AND (DtDebut=@DtDebut));" & Environment.NewLine & _
                         "END")

      ' Returns the assignment or assignments in force for one commune at @DtRech, using the
      ' half-open test: DtDebut on or before the date, and DtFin null or after it. There is no
      ' ORDER BY, and overlapping periods or several establishments can yield more than one row.
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_get_EQUA_COMMUNE_CommuneDt" & Environment.NewLine & _
                         "       @CodeInsee char(5)," & Environment.NewLine & _
                         "       @DtRech datetime" & Environment.NewLine & _
                         "AS" & Environment.NewLine & _
                         "BEGIN" & Environment.NewLine & _
                         "  SELECT *" & Environment.NewLine & _
                         "  FROM ref.EQUA_COMMUNE" & Environment.NewLine & _
                         "  WHERE ((CodeInsee=@CodeInsee)" & Environment.NewLine & _
                         "     AND (DtDebut<=@DtRech)" & Environment.NewLine & _
                         "     AND ((DtFin IS NULL) OR (DtFin>@DtRech))" & Environment.NewLine & _
                         "        );" & Environment.NewLine & _
                         "END")

      ' Returns the whole table sorted by commune, then by start date. Each commune's periods are
      ' grouped in date order, and ties between establishments on the same commune and start date
      ' have no set order.
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_getcol_EQUA_COMMUNE_All" & Environment.NewLine & _
                         "AS" & Environment.NewLine & _
                         "BEGIN" & Environment.NewLine & _
                         "  SELECT *" & Environment.NewLine & _
                         "  FROM ref.EQUA_COMMUNE" & Environment.NewLine & _
                         "  ORDER BY CodeInsee ASC, DtDebut ASC;" & Environment.NewLine & _
                         "END")

      ' Gives the full history of one commune, across all establishments, sorted by start date
      ' only.
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_getcol_EQUA_COMMUNE_CommuneAll" & Environment.NewLine & _
                         "       @CodeInsee char(5)" & Environment.NewLine & _
                         "AS" & Environment.NewLine & _
                         "BEGIN" & Environment.NewLine & _
                         "  SELECT *" & Environment.NewLine & _
                         "  FROM ref.EQUA_COMMUNE" & Environment.NewLine & _
                         "  WHERE CodeInsee=@CodeInsee" & Environment.NewLine & _
                         "  ORDER BY DtDebut ASC;" & Environment.NewLine & _
                         "END")

      ' Lists every commune assigned to one establishment, current or past, grouped by commune
      ' code and then by start date.
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_getcol_EQUA_COMMUNE_EtabAll" & Environment.NewLine & _
                         "       @CdEtabEquarissage varchar(10)" & Environment.NewLine & _
                         "AS" & Environment.NewLine & _
                         "BEGIN" & Environment.NewLine & _
                         "  SELECT *" & Environment.NewLine & _
                         "  FROM ref.EQUA_COMMUNE" & Environment.NewLine & _
                         "  WHERE CdEtabEquarissage=@CdEtabEquarissage" & Environment.NewLine & _
                         "  ORDER BY CodeInsee ASC, DtDebut ASC;" & Environment.NewLine & _
                         "END")

      ' Returns the communes an establishment serves at @DtRech under the same half-open date
      ' test, sorted by commune code. Only the current period of each commune is returned, so a
      ' commune appears more than once only if its periods overlap at that date.
      EnqueueWithInfo("CREATE PROCEDURE ref.sp_getcol_EQUA_COMMUNE_EtabDt" & Environment.NewLine & _
                         "       @CdEtabEquarissage varchar(10)," & Environment.NewLine & _
                         "       @DtRech datetime" & Environment.NewLine & _
                         "AS" & Environment.NewLine & _
                         "BEGIN" & Environment.NewLine & _
                         "  SELECT *" & Environment.NewLine & _
                         "  FROM ref.EQUA_COMMUNE" & Environment.NewLine & _
                         "  WHERE ((CdEtabEquarissage=@CdEtabEquarissage)" & Environment.NewLine & _
                         "     AND (DtDebut<=@DtRech)" & Environment.NewLine & _
                         "     AND ((DtFin IS NULL) OR (DtFin>@DtRech))" & Environment.NewLine & _
                         "        )" & Environment.NewLine & _
                         "  ORDER BY CodeInsee ASC;" & Environment.NewLine & _
                         "END")

    End Sub

#End Region

  End Class
End Namespace
