' Queues the SQL that moves a Belterex database forward one version. The constructor hands the
' base updater a data worker, a checker and the two version numbers, and the FillSqlCommands
' override fills the base's queue through the inherited Enqueue helpers. Each object is queued
' before anything that uses it: the DtPremVelage and Pays columns come before their indexes and
' procedures, CL_MOUV and RVG_LACT come before their indexes and insert procedures, the
' mailing-address view comes before the procedure that reads it, and the COURRIER key is dropped
' before the column change it would block. The insert procedures share one convention: dates
' arrive as text and are converted with style 102, and the Cheptel and Departement columns are
' filled from the first 8 and first 2 characters of UL.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
''' <summary>
''' One upgrade step that takes the schema from version 37 to 38. It changes stored procedures,
''' views, tables and indexes in the belterex, gds and dbo schemas. The step only queues SQL text.
''' Several statements depend on objects created by earlier ones, so the queueing order matters.
''' </summary>
Friend NotInheritable Class Version0037To0038Updater
    Inherits BaseSqlServerUpdater
    ''' <summary>
    ''' Takes no arguments and creates every collaborator the base needs itself. Each instance gets
    ''' the worker returned by BelterexDataWorker.NewInstance() and its own new BelterexDataChecker,
    ''' so callers only need to construct the class and hand it to whatever runs updaters.
    ''' </summary>
    Public Sub New()
        ' The two integers are passed positionally after the worker and checker, 37 then 38,
        ' matching the version numbers in the class name. They tie this queue of statements to
        ' that one version step, so they must change together with the SQL below if the step is
        ' ever renumbered.
        MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 37, 38)
    End Sub
    ''' <summary>
    ''' Only builds strings and hands them to the base queue; nothing here touches the database.
    ''' Each CREATE or ALTER of a procedure or view is queued as its own string. That matters
    ''' because SQL Server requires CREATE VIEW and CREATE/ALTER PROCEDURE to be the only statement
    ''' in a batch, so merging two of them into one string would make it fail. Statements are joined
    ''' with Environment.NewLine, so the procedure text stored on the server keeps these line
    ''' breaks.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

        ' Redefines the CL_INTER insert procedure so callers pass only UL, and the procedure
        ' derives Cheptel and Departement from it. @UL is char(13), so a shorter value is
        ' space-padded before LEFT is applied. For example, '6712345678901' gives Cheptel
        ' '67123456' and Departement '67', while 'AB12' becomes 'AB12' plus nine spaces and yields
        ' Cheptel 'AB12' plus four spaces. ALTER requires the procedure to exist already, so this
        ' step expects an earlier version to have created it.
        MyBase.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_INTER" & Environment.NewLine _
                               & "      @Adresse1 varchar(30)," & Environment.NewLine _
                               & "      @Adresse2 varchar(30)," & Environment.NewLine _
                               & "      @Adresse_Internet varchar(50)," & Environment.NewLine _
                               & "      @Civilite varchar(4)," & Environment.NewLine _
                               & "      @Code_postal varchar(5)," & Environment.NewLine _
                               & "      @Commune varchar(30)," & Environment.NewLine _
                               & "      @Fax varchar(20)," & Environment.NewLine _
                               & "      @Nom varchar(30)," & Environment.NewLine _
                               & "      @Telephone_1 varchar(20)," & Environment.NewLine _
                               & "      @Telephone_2 varchar(20)," & Environment.NewLine _
                               & "      @UL char(13)" & Environment.NewLine _
                               & "AS" & Environment.NewLine _
                               & "BEGIN" & Environment.NewLine _
                               & Environment.NewLine _
                               & "     INSERT INTO belterex.CL_INTER" & Environment.NewLine _
                               & "           (Adresse1," & Environment.NewLine _
                               & "            Adresse2," & Environment.NewLine _
                               & "            Adresse_Internet," & Environment.NewLine _
                               & "            Civilite," & Environment.NewLine _
                               & "            Code_postal," & Environment.NewLine _
                               & "            Commune," & Environment.NewLine _
                               & "            Fax," & Environment.NewLine _
                               & "            Nom," & Environment.NewLine _
                               & "            Telephone_1," & Environment.NewLine _
                               & "            Telephone_2," & Environment.NewLine _
                               & "            UL," & Environment.NewLine _
                               & "            Cheptel," & Environment.NewLine _
                               & "            Departement)" & Environment.NewLine _
                               & "     VALUES" & Environment.NewLine _
                               & "           (@Adresse1," & Environment.NewLine _
                               & "            @Adresse2," & Environment.NewLine _
                               & "            @Adresse_Internet," & Environment.NewLine _
                               & "            @Civilite," & Environment.NewLine _
                               & "            @Code_postal," & Environment.NewLine _
                               & "            @Commune," & Environment.NewLine _
                               & "            @Fax," & Environment.NewLine _
                               & "            @Nom," & Environment.NewLine _
                               & "            @Telephone_1," & Environment.NewLine _
                               & "            @Telephone_2," & Environment.NewLine _
                               & "            @UL," & Environment.NewLine _
                               & "            LEFT(@UL, 8)," & Environment.NewLine _
                               & "            LEFT(@UL, 2));" & Environment.NewLine _
                               & Environment.NewLine _
                               & "END")

        ' Redefines the CL_OBSV insert procedure with the same Cheptel/Departement derivation from
        ' @UL. The two date inputs are handled differently. @DaPaUL arrives as varchar(10) text
        ' and is converted with style 102, the yyyy.mm.dd form whose 4+1+2+1+2 characters fill
        ' exactly 10, so text in another layout raises a conversion error. @DaAnEc is already
        ' datetime and is stored unchanged. RTRIM strips trailing spaces from @Bovin, so a value
        ' padded by the caller is stored without them.
        MyBase.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_OBSV" & Environment.NewLine _
                               & "       @DaPaUL varchar(10)," & Environment.NewLine _
                               & "       @Bovin varchar(12)," & Environment.NewLine _
                               & "       @CaAbTx char(1)," & Environment.NewLine _
                               & "       @EtFeOb char(1)," & Environment.NewLine _
                               & "       @NuLact smallint," & Environment.NewLine _
                               & "       @Lai24H smallint," & Environment.NewLine _
                               & "       @TB smallint," & Environment.NewLine _
                               & "       @TP smallint," & Environment.NewLine _
                               & "       @TA smallint," & Environment.NewLine _
                               & "       @Cellule smallint," & Environment.NewLine _
                               & "       @Uree smallint," & Environment.NewLine _
                               & "       @DaAnEc datetime," & Environment.NewLine _
                               & "       @UL char(13)," & Environment.NewLine _
                               & "       @Race char(2)" & Environment.NewLine _
                               & "AS" & Environment.NewLine _
                               & "BEGIN" & Environment.NewLine _
                               & Environment.NewLine _
                               & "     INSERT INTO belterex.CL_OBSV" & Environment.NewLine _
                               & "           (DaPaUL," & Environment.NewLine _
                               & "            Bovin," & Environment.NewLine _
                               & "            CaAbTx," & Environment.NewLine _
                               & "            EtFeOb," & Environment.NewLine _
                               & "            NuLact," & Environment.NewLine _
                               & "            Lai24H," & Environment.NewLine _
                               & "            TB," & Environment.NewLine _
                               & "            TP," & Environment.NewLine _
                               & "            TA," & Environment.NewLine _
                               & "            Cellule," & Environment.NewLine _
                               & "            Uree," & Environment.NewLine _
                               & "            DaAnEc," & Environment.NewLine _
                               & "            UL," & Environment.NewLine _
                               & "            Race," & Environment.NewLine _
                               & "            Cheptel," & Environment.NewLine _
                               & "            Departement)" & Environment.NewLine _
                               & "     VALUES" & Environment.NewLine _
                               & "           (CONVERT(datetime, @DaPaUL, 102)," & Environment.NewLine _
                               & "            RTRIM(@Bovin)," & Environment.NewLine _
                               & "            @CaAbTx," & Environment.NewLine _
                               & "            @EtFeOb," & Environment.NewLine _
                               & "            @NuLact," & Environment.NewLine _
                               & "            @Lai24H," & Environment.NewLine _
                               & "            @TB," & Environment.NewLine _
                               & "            @TP," & Environment.NewLine _
                               & "            @TA," & Environment.NewLine _
                               & "            @Cellule," & Environment.NewLine _
                               & "            @Uree," & Environment.NewLine _
                               & "            @DaAnEc," & Environment.NewLine _
                               & "            @UL," & Environment.NewLine _
                               & "            @Race," & Environment.NewLine _
                               & "            LEFT(@UL, 8)," & Environment.NewLine _
                               & "            LEFT(@UL, 2));" & Environment.NewLine _
                               & Environment.NewLine _
                               & "END")

        ' Adds the nullable datetime column before the index on it and before the procedure that
        ' writes it. Both later statements would fail if they ran first. Existing rows start with
        ' NULL in this column until something sets it.
        MyBase.EnqueueCreateColumn("belterex", "RVG_BOVIDE", "DtPremVelage", "datetime", True)
        ' Dropping any index of this name first lets the CREATE below reuse the name
        ' RVG_BOVIDE_idx5. A CREATE INDEX with a name already used on the table fails, because
        ' DROP_EXISTING is OFF.
        MyBase.EnqueueDropIndex("belterex.RVG_BOVIDE", "RVG_BOVIDE_idx5", True)
        ' Indexes the new DtPremVelage column on the INDEX filegroup, so that filegroup must exist
        ' in the target database or the statement fails. With ONLINE = OFF the table is locked
        ' while the index builds, which on a large RVG_BOVIDE can block other work for the
        ' duration.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [RVG_BOVIDE_idx5] ON [belterex].[RVG_BOVIDE]" & Environment.NewLine _
                               & "  ([DtPremVelage])" & Environment.NewLine _
                               & "WITH (" & Environment.NewLine _
                               & "  PAD_INDEX = OFF," & Environment.NewLine _
                               & "  DROP_EXISTING = OFF," & Environment.NewLine _
                               & "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine _
                               & "  SORT_IN_TEMPDB = OFF," & Environment.NewLine _
                               & "  ONLINE = OFF," & Environment.NewLine _
                               & "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine _
                               & "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine _
                               & "ON [INDEX]")

        ' Dropping the procedure first lets the following CREATE PROCEDURE succeed whether or not
        ' an older definition exists, since CREATE fails on an existing name.
        MyBase.EnqueueDropProcedure("belterex.sp_SPTBAF_RVG_BOVIDE", True)
        ' Creates, but does not run, the procedure that fills DtPremVelage. The derived table Veau
        ' groups all RVG_BOVIDE rows by (COPAMI, NUMEIP) and keeps the smallest DANAIS of each
        ' group. Each RVG_BOVIDE row whose (COPAIP, NUNATI) equals a group's (COPAMI, NUMEIP)
        ' receives that minimum. For example, three rows sharing COPAMI 'X' and NUMEIP '1' with
        ' DANAIS values d1 < d2 < d3 set DtPremVelage to d1 on the row with COPAIP 'X' and NUNATI
        ' '1'. Because the join is INNER, rows with no matching group keep their current value.
        ' NUNATI and COPAIP resolve to the outer table because Veau exposes only COPAMI, NUMEIP
        ' and MinDtVelage.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBAF_RVG_BOVIDE" & Environment.NewLine _
                               & "AS" & Environment.NewLine _
                               & "BEGIN" & Environment.NewLine _
                               & Environment.NewLine _
                               & "     /* Maj DtPremVelage */" & Environment.NewLine _
                               & "     UPDATE belterex.RVG_BOVIDE" & Environment.NewLine _
                               & "     SET DtPremVelage=Veau.MinDtVelage" & Environment.NewLine _
                               & "     FROM belterex.RVG_BOVIDE" & Environment.NewLine _
                               & "     INNER JOIN (SELECT vx.COPAMI, vx.NUMEIP, MIN(vx.DANAIS) AS MinDtVelage" & Environment.NewLine _
                               & "                 FROM belterex.RVG_BOVIDE vx" & Environment.NewLine _
                               & "                 GROUP BY vx.COPAMI, vx.NUMEIP) AS Veau" & Environment.NewLine _
                               & "     ON (Veau.NUMEIP = NUNATI) AND (Veau.COPAMI = COPAIP);" & Environment.NewLine _
                               & Environment.NewLine _
                               & "END")

        ' Dropping the view before recreating it lets CREATE VIEW succeed on reruns or over an
        ' older definition, because CREATE fails when the name already exists.
        MyBase.EnqueueDropView("gds.V_ELEVEURS_ACTIFS", True)
        ' Lists breeders from belterex.V_ELEVEURS_ACTIF whose Departement is '67'. Each breeder
        ' gets an NbBovin count when a row with the same CpCheptel and Cheptel exists in
        ' V_MVT_ELEVEUR_BOVIN_ACTIF. With the LEFT JOIN, a breeder with no such row still appears,
        ' with NbBovin NULL. If that view held two rows for one pair, the breeder would appear
        ' twice. Both referenced views must exist when this CREATE runs.
        MyBase.EnqueueWithInfo("CREATE VIEW gds.V_ELEVEURS_ACTIFS" & Environment.NewLine _
                               & "AS" & Environment.NewLine _
                               & "  SELECT el.CpCheptel," & Environment.NewLine _
                               & "         el.Cheptel," & Environment.NewLine _
                               & "         el.TDDebPrBovin," & Environment.NewLine _
                               & "         bo.NbBovin," & Environment.NewLine _
                               & "         el.TDDebPrOvin," & Environment.NewLine _
                               & "         el.TDDebPrCaprin," & Environment.NewLine _
                               & "         el.TDDebPrPorcin," & Environment.NewLine _
                               & "         el.TDDebPrVolaille" & Environment.NewLine _
                               & "  FROM belterex.V_ELEVEURS_ACTIF el" & Environment.NewLine _
                               & "  LEFT JOIN belterex.V_MVT_ELEVEUR_BOVIN_ACTIF bo" & Environment.NewLine _
                               & "  ON ((el.CpCheptel = bo.CpCheptel) AND (el.Cheptel = bo.Cheptel))" & Environment.NewLine _
                               & "  WHERE el.Departement='67';")

        ' The key must be removed before RefCou can be altered, since SQL Server refuses ALTER
        ' COLUMN on a column that belongs to a primary key.
        MyBase.EnqueueDropPrimaryKey("belterex.COURRIER", "COURRIER_pk", True)

        ' Plain Enqueue, with no existence check. The change to int NOT NULL fails if any row
        ' holds a NULL RefCou or a value that cannot convert to int, which stops the step with
        ' COURRIER left without its key.
        MyBase.Enqueue("ALTER TABLE belterex.COURRIER ALTER COLUMN RefCou int NOT NULL")

        ' Re-adds the key on the now NOT NULL RefCou. Duplicate RefCou values make this statement
        ' fail. Because the key is clustered, the table's rows are stored on the BELTEREX
        ' filegroup.
        MyBase.EnqueueWithInfo("ALTER TABLE [belterex].[COURRIER]" & Environment.NewLine _
                               & "ADD CONSTRAINT [COURRIER_pk]" & Environment.NewLine _
                               & "PRIMARY KEY CLUSTERED ([RefCou])" & Environment.NewLine _
                               & "WITH (" & Environment.NewLine _
                               & "  PAD_INDEX = OFF," & Environment.NewLine _
                               & "  IGNORE_DUP_KEY = OFF," & Environment.NewLine _
                               & "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine _
                               & "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine _
                               & "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine _
                               & "ON [BELTEREX]")

        ' Removes any existing view of this name so the CREATE below always installs the
        ' definition given here.
        MyBase.EnqueueDropView("dbo.V_EntrepriseAgricole_AdresseCourrier", True)
        ' Builds one mailing-address row per enterprise from the CA67 database on the same server,
        ' using three-part names. That database and its three tables must be reachable for the
        ' view to be created and queried. The inner joins mean an enterprise appears only if its
        ' Id_Courrier matches a Courrier_entreprise row whose Id_Adresse matches an Adresse row.
        ' Otherwise it is absent rather than returned with NULL address columns. The aliases
        ' rename the source columns, with Id_Entreprise exposed as CdBdChab67, the key that the
        ' lookup procedure below filters on.
        MyBase.EnqueueWithInfo("CREATE VIEW dbo.V_EntrepriseAgricole_AdresseCourrier" & Environment.NewLine _
                               & Environment.NewLine _
                               & "AS" & Environment.NewLine _
                               & Environment.NewLine _
                               & "  SELECT e.Id_Entreprise AS CdBdChab67," & Environment.NewLine _
                               & "         e.Raison_Sociale AS Civil," & Environment.NewLine _
                               & "         e.Denomination AS Nom," & Environment.NewLine _
                               & "         a.Adresse_Rue AS Adresse," & Environment.NewLine _
                               & "         a.Adresse_Complement AS Adresse2," & Environment.NewLine _
                               & "         a.Adresse_Complement2 AS Adresse3," & Environment.NewLine _
                               & "         a.Code_Postal AS CPostal," & Environment.NewLine _
                               & "         a.Commune AS Commune," & Environment.NewLine _
                               & "         a.Telephone AS Telephone," & Environment.NewLine _
                               & "         a.Telephone2 AS Telephone2," & Environment.NewLine _
                               & "         a.Telecopie AS Fax," & Environment.NewLine _
                               & "         a.Courriel AS Courriel" & Environment.NewLine _
                               & "  FROM (CA67.dbo.Courrier_entreprise c" & Environment.NewLine _
                               & "  INNER JOIN CA67.dbo.Adresse a  ON c.Id_Adresse = a.Id_Adresse)" & Environment.NewLine _
                               & "  INNER JOIN CA67.dbo.Entreprise_agricole e ON c.Id_Courrier = e.Id_Courrier;")

        ' Dropped and recreated rather than altered, so the step works whether or not the
        ' procedure already exists.
        MyBase.EnqueueDropProcedure("dbo.sp_get_V_EntrepriseAgricole_AdresseCourrier", True)
        ' Returns the view rows whose CdBdChab67 equals the given id. An id with no matching
        ' enterprise gives an empty result set rather than an error. SELECT * means the columns
        ' returned follow whatever the view defines. The view must be queued before this
        ' procedure, which is why it is created just above.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_V_EntrepriseAgricole_AdresseCourrier" & Environment.NewLine _
                               & "       @CdBdChab67 int" & Environment.NewLine _
                               & "AS" & Environment.NewLine _
                               & "BEGIN" & Environment.NewLine _
                               & "     SELECT *" & Environment.NewLine _
                               & "     FROM dbo.V_EntrepriseAgricole_AdresseCourrier" & Environment.NewLine _
                               & "     WHERE CdBdChab67=@CdBdChab67;" & Environment.NewLine _
                               & "END")

        ' Dropping CL_MOUV discards every row it held; the table recreated below starts empty.
        ' This drop comes before the CREATE TABLE so the same name can be reused.
        MyBase.EnqueueDropTable("belterex.CL_MOUV", True)
        ' Removes the old insert procedure for CL_MOUV so the CREATE PROCEDURE further down can
        ' use the name.
        MyBase.EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_MOUV", True)
        ' Recreates CL_MOUV on the BELTEREX filegroup with the clustered key (UL, Bovin, DaEntr).
        ' A second insert with the same three values fails on the key. Because DaEntr is part of
        ' the key it is NOT NULL, while DaSort may be NULL. Cheptel is char(8) and Departement
        ' char(2), sized to hold the LEFT(UL, 8) and LEFT(UL, 2) values the insert procedure
        ' writes.
        MyBase.EnqueueWithInfo("CREATE TABLE [belterex].[CL_MOUV] (" & Environment.NewLine _
                               & "  [Bovin] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                               & "  [DaEntr] datetime NOT NULL," & Environment.NewLine _
                               & "  [DaSort] datetime NULL," & Environment.NewLine _
                               & "  [Mouvement] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine _
                               & "  [UL] varchar(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                               & "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                               & "  [Departement] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                               & "  CONSTRAINT [CL_MOUV_pk] PRIMARY KEY CLUSTERED ([UL], [Bovin], [DaEntr])" & Environment.NewLine _
                               & ")" & Environment.NewLine _
                               & "ON [BELTEREX]")

        ' Secondary index on Cheptel, the 8-character UL prefix, placed on the INDEX filegroup. It
        ' has to come after the CREATE TABLE above and before any rows arrive, when building it
        ' costs nothing.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [CL_MOUV_idx] ON [belterex].[CL_MOUV]" & Environment.NewLine _
                               & "  ([Cheptel])" & Environment.NewLine _
                               & "WITH (" & Environment.NewLine _
                               & "  PAD_INDEX = OFF," & Environment.NewLine _
                               & "  DROP_EXISTING = OFF," & Environment.NewLine _
                               & "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine _
                               & "  SORT_IN_TEMPDB = OFF," & Environment.NewLine _
                               & "  ONLINE = OFF," & Environment.NewLine _
                               & "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine _
                               & "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine _
                               & "ON [INDEX]")

        ' Secondary index on Departement, the 2-character UL prefix, also on the INDEX filegroup.
        ' Like the Cheptel index, it depends on the table having just been created.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [CL_MOUV_idx2] ON [belterex].[CL_MOUV]" & Environment.NewLine _
                               & "  ([Departement])" & Environment.NewLine _
                               & "WITH (" & Environment.NewLine _
                               & "  PAD_INDEX = OFF," & Environment.NewLine _
                               & "  DROP_EXISTING = OFF," & Environment.NewLine _
                               & "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine _
                               & "  SORT_IN_TEMPDB = OFF," & Environment.NewLine _
                               & "  ONLINE = OFF," & Environment.NewLine _
                               & "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine _
                               & "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine _
                               & "ON [INDEX]")

        ' Supports lookups by exit date. Unlike the other new indexes, this one is created on the
        ' BELTEREX filegroup.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [CL_MOUV_idx3] ON [belterex].[CL_MOUV]" & Environment.NewLine _
                               & "  ([DaSort])" & Environment.NewLine _
                               & "WITH (" & Environment.NewLine _
                               & "  PAD_INDEX = OFF," & Environment.NewLine _
                               & "  DROP_EXISTING = OFF," & Environment.NewLine _
                               & "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine _
                               & "  SORT_IN_TEMPDB = OFF," & Environment.NewLine _
                               & "  ONLINE = OFF," & Environment.NewLine _
                               & "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine _
                               & "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine _
                               & "ON [BELTEREX]")

        ' Inserts one CL_MOUV row, converting both date texts with style 102 (yyyy.mm.dd, 10
        ' characters, matching the varchar(10) parameters). A NULL @DaSort converts to NULL and is
        ' accepted. A NULL @DaEntr also converts to NULL but is rejected by the NOT NULL key
        ' column. @UL is varchar(13), so it is not padded: a 5-character UL gives a 5-character
        ' LEFT(@UL, 8), which char(8) Cheptel then pads with spaces. This CREATE must follow the
        ' table creation, since the table's columns are checked when the procedure is created.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_MOUV" & Environment.NewLine _
                               & "       @Bovin varchar(12)," & Environment.NewLine _
                               & "       @Cosu char(1)," & Environment.NewLine _
                               & "       @DaEntr varchar(10)," & Environment.NewLine _
                               & "       @DaSort varchar(10)," & Environment.NewLine _
                               & "       @Mouvement char(1)," & Environment.NewLine _
                               & "       @UL varchar(13)" & Environment.NewLine _
                               & "AS" & Environment.NewLine _
                               & "BEGIN" & Environment.NewLine _
                               & Environment.NewLine _
                               & "       INSERT INTO belterex.CL_MOUV" & Environment.NewLine _
                               & "              (Bovin," & Environment.NewLine _
                               & "               DaEntr," & Environment.NewLine _
                               & "               DaSort," & Environment.NewLine _
                               & "               Mouvement," & Environment.NewLine _
                               & "               UL," & Environment.NewLine _
                               & "               Cheptel," & Environment.NewLine _
                               & "               Departement)" & Environment.NewLine _
                               & "            VALUES" & Environment.NewLine _
                               & "              (@Bovin," & Environment.NewLine _
                               & "               CONVERT(datetime, @DaEntr, 102)," & Environment.NewLine _
                               & "               CONVERT(datetime, @DaSort, 102)," & Environment.NewLine _
                               & "               @Mouvement," & Environment.NewLine _
                               & "               @UL," & Environment.NewLine _
                               & "               LEFT(@UL, 8)," & Environment.NewLine _
                               & "               LEFT(@UL, 2));" & Environment.NewLine _
                               & Environment.NewLine _
                               & "END")


        ' Adds Pays to CL_LACT before the procedure and index that name it. SQL Server rejects a
        ' procedure whose INSERT names a missing column of an existing table. The final argument
        ' is written as the quoted SQL literal 'XX', with the quotes included in the string.
        MyBase.EnqueueCreateColumn("belterex", "CL_LACT", "Pays", "char(2)", True, False, "'XX'")
        ' Extends the CL_LACT insert procedure with @Pays as its last parameter, so callers that
        ' pass parameters by position must add it at the end. The procedure converts the date
        ' texts @DaTaDe, @DaTariss1, @Velage and @DaNais with style 102. @DaNais is stored in the
        ' column DtNaissance, not a column of the same name. @Pays is varchar(2) but the column is
        ' char(2), so a one-letter value such as 'F' is stored as 'F' plus a space.
        MyBase.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_LACT" & Environment.NewLine _
                               & "       @Bovin varchar(12)," & Environment.NewLine _
                               & "       @CaNoQu varchar(1)," & Environment.NewLine _
                               & "       @DaTaDe varchar(10)," & Environment.NewLine _
                               & "       @DaTariss1 varchar(10)," & Environment.NewLine _
                               & "       @DuLact smallint," & Environment.NewLine _
                               & "       @LA305L int," & Environment.NewLine _
                               & "       @LaToLa int," & Environment.NewLine _
                               & "       @MG305L int," & Environment.NewLine _
                               & "       @MGToLa int," & Environment.NewLine _
                               & "       @MP305L int," & Environment.NewLine _
                               & "       @MPToLa int," & Environment.NewLine _
                               & "       @MSU305 int," & Environment.NewLine _
                               & "       @MSUToLa int," & Environment.NewLine _
                               & "       @NomBovi varchar(10)," & Environment.NewLine _
                               & "       @NomPere varchar(10)," & Environment.NewLine _
                               & "       @NuLact smallint," & Environment.NewLine _
                               & "       @Race varchar(2)," & Environment.NewLine _
                               & "       @TB305L smallint," & Environment.NewLine _
                               & "       @TBTOLA smallint," & Environment.NewLine _
                               & "       @TP305L smallint," & Environment.NewLine _
                               & "       @TPToLa smallint," & Environment.NewLine _
                               & "       @TyQuLa varchar(2)," & Environment.NewLine _
                               & "       @UL varchar(13)," & Environment.NewLine _
                               & "       @Velage varchar(10)," & Environment.NewLine _
                               & "       @DaNais varchar(10)," & Environment.NewLine _
                               & "       @Pays varchar(2)" & Environment.NewLine _
                               & "AS" & Environment.NewLine _
                               & "BEGIN" & Environment.NewLine _
                               & Environment.NewLine _
                               & "     INSERT INTO belterex.CL_LACT" & Environment.NewLine _
                               & "           (Bovin," & Environment.NewLine _
                               & "            CaNoQu," & Environment.NewLine _
                               & "            DaTaDe," & Environment.NewLine _
                               & "            DaTariss1," & Environment.NewLine _
                               & "            DuLact," & Environment.NewLine _
                               & "            LA305L," & Environment.NewLine _
                               & "            LaToLa," & Environment.NewLine _
                               & "            MG305L," & Environment.NewLine _
                               & "            MGToLa," & Environment.NewLine _
                               & "            MP305L," & Environment.NewLine _
                               & "            MPToLa," & Environment.NewLine _
                               & "            MSU305," & Environment.NewLine _
                               & "            MSUToLa," & Environment.NewLine _
                               & "            NomBovi," & Environment.NewLine _
                               & "            NomPere," & Environment.NewLine _
                               & "            NuLact," & Environment.NewLine _
                               & "            Race," & Environment.NewLine _
                               & "            TB305L," & Environment.NewLine _
                               & "            TBTOLA," & Environment.NewLine _
                               & "            TP305L," & Environment.NewLine _
                               & "            TPToLa," & Environment.NewLine _
                               & "            TyQuLa," & Environment.NewLine _
                               & "            UL," & Environment.NewLine _
                               & "            Velage," & Environment.NewLine _
                               & "            DtNaissance," & Environment.NewLine _
                               & "            Cheptel," & Environment.NewLine _
                               & "            Departement," & Environment.NewLine _
                               & "            Pays)" & Environment.NewLine _
                               & "     VALUES" & Environment.NewLine _
                               & "           (@Bovin," & Environment.NewLine _
                               & "            @CaNoQu," & Environment.NewLine _
                               & "            CONVERT(datetime, @DaTaDe, 102)," & Environment.NewLine _
                               & "            CONVERT(datetime, @DaTariss1, 102)," & Environment.NewLine _
                               & "            @DuLact," & Environment.NewLine _
                               & "            @LA305L," & Environment.NewLine _
                               & "            @LaToLa," & Environment.NewLine _
                               & "            @MG305L," & Environment.NewLine _
                               & "            @MGToLa," & Environment.NewLine _
                               & "            @MP305L," & Environment.NewLine _
                               & "            @MPToLa," & Environment.NewLine _
                               & "            @MSU305," & Environment.NewLine _
                               & "            @MSUToLa," & Environment.NewLine _
                               & "            @NomBovi," & Environment.NewLine _
                               & "            @NomPere," & Environment.NewLine _
                               & "            @NuLact," & Environment.NewLine _
                               & "            @Race," & Environment.NewLine _
                               & "            @TB305L," & Environment.NewLine _
                               & "            @TBTOLA," & Environment.NewLine _
                               & "            @TP305L," & Environment.NewLine _
                               & "            @TPToLa," & Environment.NewLine _
                               & "            @TyQuLa," & Environment.NewLine _
                               & "            @UL," & Environment.NewLine _
                               & "            CONVERT(datetime, @Velage, 102)," & Environment.NewLine _
                               & "            CONVERT(datetime, @DaNais, 102)," & Environment.NewLine _
                               & "            LEFT(@UL, 8)," & Environment.NewLine _
                               & "            LEFT(@UL, 2)," & Environment.NewLine _
                               & "            @Pays);" & Environment.NewLine _
                               & Environment.NewLine _
                               & "END")

        ' Raw DROP INDEX text with no existence check, unlike the helper-based drops elsewhere.
        ' This statement therefore requires CL_LACT_idx to exist when the step runs and fails
        ' otherwise.
        MyBase.Enqueue("DROP INDEX [CL_LACT_idx] ON [belterex].[CL_LACT]")
        ' Rebuilds CL_LACT_idx with Pays as the leading key, so lookups that give both Pays and
        ' Bovin, like sp_get_CL_LACT below, can seek on it. A search on Bovin alone cannot seek on
        ' this index, because Bovin is only the second key column. Pays must already exist, which
        ' is why the column is added first.
        MyBase.Enqueue("CREATE NONCLUSTERED INDEX [CL_LACT_idx] ON [belterex].[CL_LACT]" & Environment.NewLine _
                       & "  ([Pays], [Bovin])" & Environment.NewLine _
                       & "WITH (" & Environment.NewLine _
                       & "  PAD_INDEX = OFF," & Environment.NewLine _
                       & "  DROP_EXISTING = OFF," & Environment.NewLine _
                       & "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine _
                       & "  SORT_IN_TEMPDB = OFF," & Environment.NewLine _
                       & "  ONLINE = OFF," & Environment.NewLine _
                       & "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine _
                       & "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine _
                       & "ON [INDEX]")

        ' The single-row lookup now filters on Pays as well as Bovin and NuLact, with @Pays as the
        ' first parameter. Callers must supply it, and positional callers must put it first. A
        ' Bovin recorded under a different Pays is no longer returned, and one matching row per
        ' (Pays, Bovin, NuLact) is expected but not enforced by any key shown here.
        MyBase.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_get_CL_LACT" & Environment.NewLine _
                               & "       @Pays char(2)," & Environment.NewLine _
                               & "       @Bovin varchar(12)," & Environment.NewLine _
                               & "       @NuLact smallint" & Environment.NewLine _
                               & "AS" & Environment.NewLine _
                               & "BEGIN" & Environment.NewLine _
                               & "  SELECT *" & Environment.NewLine _
                               & "  FROM belterex.CL_LACT" & Environment.NewLine _
                               & "  WHERE ((Pays=@Pays) AND (Bovin=@Bovin) AND (NuLact=@NuLact))" & Environment.NewLine _
                               & "END")

        ' The procedure and the table it writes are both removed. No recreation of RVG_BOLACT
        ' follows, so any remaining reference to either name will fail after this step.
        MyBase.EnqueueDropProcedure("belterex.sp_SPTBCH_V_RVG_BOLACT", True)
        ' Dropping RVG_BOLACT discards all of its rows; nothing in this step copies them into the
        ' RVG_LACT table created next.
        MyBase.EnqueueDropTable("belterex.RVG_BOLACT", True)

        ' Creates RVG_LACT with the same columns that the CL_LACT insert list names, on the
        ' BELTEREX filegroup. No primary key is declared, so identical rows can be inserted more
        ' than once. DaTariss1, Velage and DtNaissance are NOT NULL, so the matching date texts
        ' must convert to a value, while DaTaDe may be NULL. Cheptel varchar(8) and Departement
        ' varchar(2) hold the LEFT(UL, 8) and LEFT(UL, 2) values without padding.
        MyBase.EnqueueWithInfo("CREATE TABLE [belterex].[RVG_LACT] (" & Environment.NewLine _
                               & "  [Bovin] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                               & "  [CaNoQu] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine _
                               & "  [DaTaDe] datetime NULL," & Environment.NewLine _
                               & "  [DaTariss1] datetime NOT NULL," & Environment.NewLine _
                               & "  [DuLact] smallint NOT NULL," & Environment.NewLine _
                               & "  [LA305L] int NOT NULL," & Environment.NewLine _
                               & "  [LaToLa] int NOT NULL," & Environment.NewLine _
                               & "  [MG305L] int NOT NULL," & Environment.NewLine _
                               & "  [MGToLa] int NOT NULL," & Environment.NewLine _
                               & "  [MP305L] int NOT NULL," & Environment.NewLine _
                               & "  [MPToLa] int NOT NULL," & Environment.NewLine _
                               & "  [MSU305] int NOT NULL," & Environment.NewLine _
                               & "  [MSUToLa] int NOT NULL," & Environment.NewLine _
                               & "  [NomBovi] varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine _
                               & "  [NomPere] varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine _
                               & "  [NuLact] smallint NOT NULL," & Environment.NewLine _
                               & "  [Race] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                               & "  [TB305L] smallint NOT NULL," & Environment.NewLine _
                               & "  [TBTOLA] smallint NOT NULL," & Environment.NewLine _
                               & "  [TP305L] smallint NOT NULL," & Environment.NewLine _
                               & "  [TPToLa] smallint NOT NULL," & Environment.NewLine _
                               & "  [TyQuLa] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine _
                               & "  [UL] varchar(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                               & "  [Velage] datetime NOT NULL," & Environment.NewLine _
                               & "  [Cheptel] varchar(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                               & "  [Departement] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                               & "  [DtNaissance] datetime NOT NULL," & Environment.NewLine _
                               & "  [Pays] char(2) COLLATE French_CI_AS NOT NULL" & Environment.NewLine _
                               & ")" & Environment.NewLine _
                               & "ON [BELTEREX]")

        ' Mirrors the rebuilt CL_LACT_idx, with Pays leading and then Bovin, so the same (Pays,
        ' Bovin) lookups can seek on RVG_LACT. Like every secondary index in this step except
        ' CL_MOUV_idx3, it goes on the INDEX filegroup.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [RVG_LACT_idx] ON [belterex].[RVG_LACT]" & Environment.NewLine _
                               & "  ([Pays], [Bovin])" & Environment.NewLine _
                               & "WITH (" & Environment.NewLine _
                               & "  PAD_INDEX = OFF," & Environment.NewLine _
                               & "  DROP_EXISTING = OFF," & Environment.NewLine _
                               & "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine _
                               & "  SORT_IN_TEMPDB = OFF," & Environment.NewLine _
                               & "  ONLINE = OFF," & Environment.NewLine _
                               & "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine _
                               & "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine _
                               & "ON [INDEX]")

        ' Indexes the full UL value, which lets a search by a complete UL seek rather than scan
        ' the table.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [RVG_LACT_idx2] ON [belterex].[RVG_LACT]" & Environment.NewLine _
                               & "  ([UL])" & Environment.NewLine _
                               & "WITH (" & Environment.NewLine _
                               & "  PAD_INDEX = OFF," & Environment.NewLine _
                               & "  DROP_EXISTING = OFF," & Environment.NewLine _
                               & "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine _
                               & "  SORT_IN_TEMPDB = OFF," & Environment.NewLine _
                               & "  ONLINE = OFF," & Environment.NewLine _
                               & "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine _
                               & "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine _
                               & "ON [INDEX]")

        ' Indexes Cheptel, the UL prefix stored by the insert procedure, for searches on that
        ' 8-character value.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [RVG_LACT_idx3] ON [belterex].[RVG_LACT]" & Environment.NewLine _
                               & "  ([Cheptel])" & Environment.NewLine _
                               & "WITH (" & Environment.NewLine _
                               & "  PAD_INDEX = OFF," & Environment.NewLine _
                               & "  DROP_EXISTING = OFF," & Environment.NewLine _
                               & "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine _
                               & "  SORT_IN_TEMPDB = OFF," & Environment.NewLine _
                               & "  ONLINE = OFF," & Environment.NewLine _
                               & "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine _
                               & "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine _
                               & "ON [INDEX]")

        ' Indexes the calving date Velage, which the insert procedure fills by converting @Velage
        ' with style 102.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [RVG_LACT_idx4] ON [belterex].[RVG_LACT]" & Environment.NewLine _
                               & "  ([Velage])" & Environment.NewLine _
                               & "WITH (" & Environment.NewLine _
                               & "  PAD_INDEX = OFF," & Environment.NewLine _
                               & "  DROP_EXISTING = OFF," & Environment.NewLine _
                               & "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine _
                               & "  SORT_IN_TEMPDB = OFF," & Environment.NewLine _
                               & "  ONLINE = OFF," & Environment.NewLine _
                               & "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine _
                               & "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine _
                               & "ON [INDEX]")

        ' Indexes Departement, the 2-character UL prefix. It is the last of five secondary indexes
        ' that all must follow the CREATE TABLE above.
        MyBase.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [RVG_LACT_idx5] ON [belterex].[RVG_LACT]" & Environment.NewLine _
                               & "  ([Departement])" & Environment.NewLine _
                               & "WITH (" & Environment.NewLine _
                               & "  PAD_INDEX = OFF," & Environment.NewLine _
                               & "  DROP_EXISTING = OFF," & Environment.NewLine _
                               & "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine _
                               & "  SORT_IN_TEMPDB = OFF," & Environment.NewLine _
                               & "  ONLINE = OFF," & Environment.NewLine _
                               & "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine _
                               & "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine _
                               & "ON [INDEX]")

        ' Inserts into RVG_LACT with exactly the parameter list and conversions of the CL_LACT
        ' insert procedure, so the same caller arguments work for either table. Dates use style
        ' 102, @DaNais fills DtNaissance, and Cheptel and Departement come from the first 8 and 2
        ' characters of @UL. For example, '6712345678901' gives '67123456' and '67'. The procedure
        ' is created last, after RVG_LACT exists, so its column list is checked against the new
        ' table.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_RVG_LACT" & Environment.NewLine _
                               & "       @Bovin varchar(12)," & Environment.NewLine _
                               & "       @CaNoQu varchar(1)," & Environment.NewLine _
                               & "       @DaTaDe varchar(10)," & Environment.NewLine _
                               & "       @DaTariss1 varchar(10)," & Environment.NewLine _
                               & "       @DuLact smallint," & Environment.NewLine _
                               & "       @LA305L int," & Environment.NewLine _
                               & "       @LaToLa int," & Environment.NewLine _
                               & "       @MG305L int," & Environment.NewLine _
                               & "       @MGToLa int," & Environment.NewLine _
                               & "       @MP305L int," & Environment.NewLine _
                               & "       @MPToLa int," & Environment.NewLine _
                               & "       @MSU305 int," & Environment.NewLine _
                               & "       @MSUToLa int," & Environment.NewLine _
                               & "       @NomBovi varchar(10)," & Environment.NewLine _
                               & "       @NomPere varchar(10)," & Environment.NewLine _
                               & "       @NuLact smallint," & Environment.NewLine _
                               & "       @Race varchar(2)," & Environment.NewLine _
                               & "       @TB305L smallint," & Environment.NewLine _
                               & "       @TBTOLA smallint," & Environment.NewLine _
                               & "       @TP305L smallint," & Environment.NewLine _
                               & "       @TPToLa smallint," & Environment.NewLine _
                               & "       @TyQuLa varchar(2)," & Environment.NewLine _
                               & "       @UL varchar(13)," & Environment.NewLine _
                               & "       @Velage varchar(10)," & Environment.NewLine _
                               & "       @DaNais varchar(10)," & Environment.NewLine _
                               & "       @Pays varchar(2)" & Environment.NewLine _
                               & "AS" & Environment.NewLine _
                               & "BEGIN" & Environment.NewLine _
                               & Environment.NewLine _
                               & "     INSERT INTO belterex.RVG_LACT" & Environment.NewLine _
                               & "           (Bovin," & Environment.NewLine _
                               & "            CaNoQu," & Environment.NewLine _
                               & "            DaTaDe," & Environment.NewLine _
                               & "            DaTariss1," & Environment.NewLine _
                               & "            DuLact," & Environment.NewLine _
                               & "            LA305L," & Environment.NewLine _
                               & "            LaToLa," & Environment.NewLine _
                               & "            MG305L," & Environment.NewLine _
                               & "            MGToLa," & Environment.NewLine _
                               & "            MP305L," & Environment.NewLine _
                               & "            MPToLa," & Environment.NewLine _
                               & "            MSU305," & Environment.NewLine _
                               & "            MSUToLa," & Environment.NewLine _
                               & "            NomBovi," & Environment.NewLine _
                               & "            NomPere," & Environment.NewLine _
                               & "            NuLact," & Environment.NewLine _
                               & "            Race," & Environment.NewLine _
                               & "            TB305L," & Environment.NewLine _
                               & "            TBTOLA," & Environment.NewLine _
                               & "            TP305L," & Environment.NewLine _
                               & "            TPToLa," & Environment.NewLine _
                               & "            TyQuLa," & Environment.NewLine _
                               & "            UL," & Environment.NewLine _
                               & "            Velage," & Environment.NewLine _
                               & "            DtNaissance," & Environment.NewLine _
                               & "            Cheptel," & Environment.NewLine _
                               & "            Departement," & Environment.NewLine _
                               & "            Pays)" & Environment.NewLine _
                               & "     VALUES" & Environment.NewLine _
                               & "           (@Bovin," & Environment.NewLine _
                               & "            @CaNoQu," & Environment.NewLine _
                               & "            CONVERT(datetime, @DaTaDe, 102)," & Environment.NewLine _
                               & "            CONVERT(datetime, @DaTariss1, 102)," & Environment.NewLine _
                               & "            @DuLact," & Environment.NewLine _
                               & "            @LA305L," & Environment.NewLine _
                               & "            @LaToLa," & Environment.NewLine _
                               & "            @MG305L," & Environment.NewLine _
                               & "            @MGToLa," & Environment.NewLine _
                               & "            @MP305L," & Environment.NewLine _
                               & "            @MPToLa," & Environment.NewLine _
                               & "            @MSU305," & Environment.NewLine _
                               & "            @MSUToLa," & Environment.NewLine _
                               & "            @NomBovi," & Environment.NewLine _
                               & "            @NomPere," & Environment.NewLine _
                               & "            @NuLact," & Environment.NewLine _
                               & "            @Race," & Environment.NewLine _
                               & "            @TB305L," & Environment.NewLine _
                               & "            @TBTOLA," & Environment.NewLine _
                               & "            @TP305L," & Environment.NewLine _
                               & "            @TPToLa," & Environment.NewLine _
                               & "            @TyQuLa," & Environment.NewLine _
                               & "            @UL," & Environment.NewLine _
                               & "            CONVERT(datetime, @Velage, 102)," & Environment.NewLine _
                               & "            CONVERT(datetime, @DaNais, 102)," & Environment.NewLine _
                               & "            LEFT(@UL, 8)," & Environment.NewLine _
                               & "            LEFT(@UL, 2)," & Environment.NewLine _
                               & "            @Pays);" & Environment.NewLine _
                               & Environment.NewLine _
                               & "END")

    End Sub
End Class
End Namespace
