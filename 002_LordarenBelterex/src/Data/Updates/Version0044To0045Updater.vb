' Builds the set of T-SQL statements that the base updater receives for the step from 44 to 45.
' FillSqlCommands calls eight private methods in a fixed order. Each method hands statement text
' for one area to the inherited Enqueue methods: new SKB columns and their insert procedure, a new
' RVG_BOVIGE table, lookup procedures over RVG tables, and rebuilt schema-bound views. The methods
' share no state and only pass strings to the base class, so the order of calls sets the order in
' which statements are handed over. Some later statements depend on earlier ones, such as the
' table or view they read.
Imports GallaTor.Data.SqlServer

Imports Lordaren.Belterex.Core

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Sealed and Friend, so the update step can only be built inside this assembly and cannot be
    ''' specialised; all of its behaviour beyond the statement list comes from BaseSqlServerUpdater.
    ''' </summary>
    Friend NotInheritable Class Version0044To0045Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so every instance describes the same step with the same worker and
        ''' checker.
        ''' </summary>
        Public Sub New()
            ' Hands the base class a fresh worker from BelterexDataWorker.NewInstance, a new
            ' BelterexDataChecker, and the pair 44 and 45, which matches the numbers in the class
            ' name; changing these numbers changes which step this updater claims to perform.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 44, 45)
        End Sub

        ''' <summary>
        ''' Override that supplies this step's statements; it adds nothing itself and only fixes the
        ''' order of the eight area methods below.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Runs first so the five SKB columns are handed over ahead of anything else; nothing
            ' later in this list depends on SKB.
            Maj_SKB()
            Maj_RVG_LACT()
            Maj_RVG_BOVIGE()
            Maj_RVG_BOVIDE()
            Maj_RVG_IPGMOU()
            ' Must stay before Maj_RVG_Conduites and Maj_RVG_Detenteur only if their objects come
            ' to depend on these views; as written, the three methods touch separate views and
            ' could be reordered without breaking references.
            Maj_RVG_Cheptels()
            Maj_RVG_Detenteur()
            Maj_RVG_Conduites()

        End Sub

        ''' <summary>
        ''' Extends SKB in two stages: first the five new nullable columns, then a rewritten insert
        ''' procedure that writes them. The columns must be handed over before the ALTER PROCEDURE,
        ''' because SQL Server checks column names of an existing table when the procedure body is
        ''' compiled.
        ''' </summary>
        Private Sub Maj_SKB()

            ' The lengths declared here must match the procedure parameters below: CodeFab,
            ' CodeEspece and TypPdt are one character, RepPdt1 and RepPdt2 eight. A longer value
            ' passed to the procedure would be cut or rejected at the parameter, not at the
            ' column.
            EnqueueCreateColumn("belterex", "SKB", "CodeFab", "varchar(1)", True)
            EnqueueCreateColumn("belterex", "SKB", "CodeEspece", "varchar(1)", True)
            EnqueueCreateColumn("belterex", "SKB", "TypPdt", "varchar(1)", True)
            EnqueueCreateColumn("belterex", "SKB", "RepPdt1", "varchar(8)", True)
            EnqueueCreateColumn("belterex", "SKB", "RepPdt2", "varchar(8)", True)

            ' ALTER PROCEDURE, not CREATE, so sp_SPTBCH_V_SKB must already exist or this statement
            ' fails; the whole parameter list is restated because ALTER replaces the definition.
            ' The five new parameters sit before @Departement, so callers that pass arguments by
            ' position must follow the new order.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_SKB" & Environment.NewLine &
                            "       @CodUtil char(1)," & Environment.NewLine &
                            "       @TDaUtil char(10)," & Environment.NewLine &
                            "       @NuCom int," & Environment.NewLine &
                            "       @NuCompRendu int," & Environment.NewLine &
                            "       @NuEnt char(8)," & Environment.NewLine &
                            "       @TypeBou char(1)," & Environment.NewLine &
                            "       @Cheptel char(8)," & Environment.NewLine &
                            "       @CpBovin varchar(2)," & Environment.NewLine &
                            "       @Bovin varchar(12)," & Environment.NewLine &
                            "       @NuSerie varchar(8)," & Environment.NewLine &
                            "       @NuTrav varchar(4)," & Environment.NewLine &
                            "       @CodReb char(1)," & Environment.NewLine &
                            "       @TDComm varchar(10)," & Environment.NewLine &
                            "       @TDLivr varchar(10)," & Environment.NewLine &
                            "       @TDRetour varchar(10)," & Environment.NewLine &
                            "       @NuComFab char(6)," & Environment.NewLine &
                            "       @CodRetour varchar(1)," & Environment.NewLine &
                            "       @Electro varchar(3)," & Environment.NewLine &
                            "       @CodeFab varchar(1)," & Environment.NewLine &
                            "       @CodeEspece varchar(1)," & Environment.NewLine &
                            "       @TypPdt varchar(1)," & Environment.NewLine &
                            "       @RepPdt1 varchar(8)," & Environment.NewLine &
                            "       @RepPdt2 varchar(8)," & Environment.NewLine &
                            "       @Departement varchar(2)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "     INSERT INTO belterex.SKB" & Environment.NewLine &
                            "         (CodUtil," & Environment.NewLine &
                            "          TDaUtil," & Environment.NewLine &
                            "          NuCom," & Environment.NewLine &
                            "          NuCompRendu," & Environment.NewLine &
                            "          NuEnt," & Environment.NewLine &
                            "          TypeBou," & Environment.NewLine &
                            "          Cheptel," & Environment.NewLine &
                            "          CpBovin," & Environment.NewLine &
                            "          Bovin," & Environment.NewLine &
                            "          NuSerie," & Environment.NewLine &
                            "          NuTrav," & Environment.NewLine &
                            "          CodReb," & Environment.NewLine &
                            "          TDComm," & Environment.NewLine &
                            "          TDLivr," & Environment.NewLine &
                            "          TDRetour," & Environment.NewLine &
                            "          NuComFab," & Environment.NewLine &
                            "          CodRetour," & Environment.NewLine &
                            "          Electro," & Environment.NewLine &
                            "          CodeFab," & Environment.NewLine &
                            "          CodeEspece," & Environment.NewLine &
                            "          TypPdt," & Environment.NewLine &
                            "          RepPdt1," & Environment.NewLine &
                            "          RepPdt2," & Environment.NewLine &
                            "          Departement)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "         (@CodUtil," & Environment.NewLine &
                            "          CONVERT(datetime, @TDaUtil, 102)," & Environment.NewLine &
                            "          @NuCom," & Environment.NewLine &
                            "          @NuCompRendu," & Environment.NewLine &
                            "          @NuEnt," & Environment.NewLine &
                            "          @TypeBou," & Environment.NewLine &
                            "          @Cheptel," & Environment.NewLine &
                            "          @CpBovin," & Environment.NewLine &
                            "          @Bovin," & Environment.NewLine &
                            "          @NuSerie," & Environment.NewLine &
                            "          @NuTrav," & Environment.NewLine &
                            "          @CodReb," & Environment.NewLine &
                            "          CONVERT(datetime, @TDComm, 102)," & Environment.NewLine &
                            "          CONVERT(datetime, @TDLivr, 102)," & Environment.NewLine &
                            "          CONVERT(datetime, @TDRetour, 102)," & Environment.NewLine &
                            "          @NuComFab," & Environment.NewLine &
                            "          @CodRetour," & Environment.NewLine &
                            "          @Electro," & Environment.NewLine &
                            "          @CodeFab," & Environment.NewLine &
                            "          @CodeEspece," & Environment.NewLine &
                            "          @TypPdt," & Environment.NewLine &
                            "          @RepPdt1," & Environment.NewLine &
                            "          @RepPdt2," & Environment.NewLine &
                            "          @Departement);" & Environment.NewLine & Environment.NewLine & "END")

        End Sub

        Private Sub Maj_RVG_LACT()

            ' Returns the rows of RVG_LACT that match a country, an animal number and a lactation
            ' number together; it uses CREATE, so it fails if a procedure of that name already
            ' exists.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_RVG_LACT" & Environment.NewLine &
                            "       @Pays char(2)," & Environment.NewLine &
                            "       @Bovin varchar(12)," & Environment.NewLine &
                            "       @NuLact smallint" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "  SELECT *" & Environment.NewLine &
                            "  FROM belterex.RVG_LACT" & Environment.NewLine &
                            "  WHERE ((Pays=@Pays) AND (Bovin=@Bovin) AND (NuLact=@NuLact))" & Environment.NewLine &
                            "END")

            ' Collection variant of the lookup above: drops the lactation filter and sorts by
            ' NuLact ascending, so callers get every lactation of one animal in order, for example
            ' 1, 2, 3. An animal with no rows gives an empty result, not an error.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_RVG_LACT" & Environment.NewLine &
                            "       @Pays char(2)," & Environment.NewLine &
                            "       @Bovin varchar(12)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "  SELECT *" & Environment.NewLine &
                            "  FROM belterex.RVG_LACT" & Environment.NewLine &
                            "  WHERE ((Pays=@Pays) AND (Bovin=@Bovin)) ORDER BY NuLact ASC" & Environment.NewLine &
                            "END")

        End Sub

        ''' <summary>
        ''' Creates the genealogy table RVG_BOVIGE, then an insert procedure and a lookup procedure
        ''' for it. The table must come first, since both procedures read from or write to it.
        ''' </summary>
        Private Sub Maj_RVG_BOVIGE()

            ' The clustered primary key on (COPAIP, NUNATI) allows one genealogy row per animal,
            ' so lookups by that pair return at most one row. French_CI_AS makes text comparisons
            ' case-insensitive and accent-sensitive. The table is placed on the BELTEREX filegroup,
            ' which must exist in the database.
            EnqueueWithInfo("CREATE TABLE [belterex].[RVG_BOVIGE] (" & Environment.NewLine &
                            "  [COPAIP] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [NUNATI] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COPAME] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [NUMERE] varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [COPAPE] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [NUPERE] varchar(12) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [RAGENE] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [DCRE] datetime NOT NULL," & Environment.NewLine &
                            "  [DMAJ] datetime NOT NULL," & Environment.NewLine &
                            "  [COOC] char(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COSI] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COSU] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [INGECE] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [CORAI1] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [PORAI1] int NULL," & Environment.NewLine &
                            "  [CORAI2] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [PORAI2] int NULL," & Environment.NewLine &
                            "  CONSTRAINT [RVG_BOVIGE_pk] PRIMARY KEY CLUSTERED ([COPAIP], [NUNATI])" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [BELTEREX]")

            ' Inserts one RVG_BOVIGE row only when no row with the same COPAIP and NUNATI exists;
            ' otherwise it does nothing and raises no error. The existence check compares the
            ' untrimmed @NUNATI against the stored, trimmed value, and SQL Server ignores trailing
            ' spaces in = comparisons. So a call with 'AB12  ' after an earlier 'AB12' counts 1
            ' and skips. If two calls race past the check, the primary key still rejects the
            ' second insert.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_RVG_BOVIGE" & Environment.NewLine &
                            "       @COPAIP char(2)," & Environment.NewLine &
                            "       @NUNATI varchar(12)," & Environment.NewLine &
                            "       @COPAME varchar(2)," & Environment.NewLine &
                            "       @NUMERE varchar(12)," & Environment.NewLine &
                            "       @COPAPE varchar(2)," & Environment.NewLine &
                            "       @NUPERE varchar(12)," & Environment.NewLine &
                            "       @RAGENE varchar(2)," & Environment.NewLine &
                            "       @DCRE datetime," & Environment.NewLine &
                            "       @DMAJ datetime," & Environment.NewLine &
                            "       @COOC char(4)," & Environment.NewLine &
                            "       @COSI char(1)," & Environment.NewLine &
                            "       @COSU char(1)," & Environment.NewLine &
                            "       @INGECE varchar(1)," & Environment.NewLine &
                            "       @CORAI1 varchar(2)," & Environment.NewLine &
                            "       @PORAI1 int," & Environment.NewLine &
                            "       @CORAI2 varchar(2)," & Environment.NewLine &
                            "       @PORAI2 int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "  /* On évite les doublons renvoyés par la vue */" & Environment.NewLine & Environment.NewLine &
                            "  DECLARE @NbEnr int;" & Environment.NewLine &
                            "  SET @NbEnr=(SELECT COUNT(*) FROM belterex.RVG_BOVIGE" & Environment.NewLine &
                            "              WHERE ((COPAIP=@COPAIP) AND (NUNATI=@NUNATI)))" & Environment.NewLine & Environment.NewLine &
                            "  IF (@NbEnr=0)" & Environment.NewLine &
                            "  BEGIN" & Environment.NewLine &
                            "    INSERT INTO belterex.RVG_BOVIGE" & Environment.NewLine &
                            "         (COPAIP," & Environment.NewLine &
                            "          NUNATI," & Environment.NewLine &
                            "          COPAME," & Environment.NewLine &
                            "          NUMERE," & Environment.NewLine &
                            "          COPAPE," & Environment.NewLine &
                            "          NUPERE," & Environment.NewLine &
                            "          RAGENE," & Environment.NewLine &
                            "          DCRE," & Environment.NewLine &
                            "          DMAJ," & Environment.NewLine &
                            "          COOC," & Environment.NewLine &
                            "          COSI," & Environment.NewLine &
                            "          COSU," & Environment.NewLine &
                            "          INGECE," & Environment.NewLine &
                            "          CORAI1," & Environment.NewLine &
                            "          PORAI1," & Environment.NewLine &
                            "          CORAI2," & Environment.NewLine &
                            "          PORAI2)" & Environment.NewLine &
                            "    VALUES" & Environment.NewLine &
                            "         (@COPAIP," & Environment.NewLine &
                            "          RTRIM(@NUNATI)," & Environment.NewLine &
                            "          @COPAME," & Environment.NewLine &
                            "          RTRIM(@NUMERE)," & Environment.NewLine &
                            "          @COPAPE," & Environment.NewLine &
                            "          RTRIM(@NUPERE)," & Environment.NewLine &
                            "          @RAGENE," & Environment.NewLine &
                            "          @DCRE," & Environment.NewLine &
                            "          @DMAJ," & Environment.NewLine &
                            "          @COOC," & Environment.NewLine &
                            "          @COSI," & Environment.NewLine &
                            "          @COSU," & Environment.NewLine &
                            "          @INGECE," & Environment.NewLine &
                            "          @CORAI1," & Environment.NewLine &
                            "          @PORAI1," & Environment.NewLine &
                            "          @CORAI2," & Environment.NewLine &
                            "          @PORAI2);" & Environment.NewLine &
                            "  END" & Environment.NewLine & Environment.NewLine &
                            "END")

            ' Reads one genealogy row by its full primary key, so the result holds zero or one
            ' row.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_RVG_BOVIGE" & Environment.NewLine &
                            "       @COPAIP char(2)," & Environment.NewLine &
                            "       @NUNATI varchar(12)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "  SELECT * FROM belterex.RVG_BOVIGE" & Environment.NewLine &
                            "  WHERE ((COPAIP=@COPAIP) AND (NUNATI=@NUNATI))" & Environment.NewLine &
                            "END")

        End Sub

        ''' <summary>
        ''' Adds only a lookup; RVG_BOVIDE is not created in this step, so the table is expected to
        ''' exist already with COPAIP and NUNATI columns.
        ''' </summary>
        Private Sub Maj_RVG_BOVIDE()

            ' The caller-facing names @CpBovin and @NumBovin map to the columns COPAIP and NUNATI,
            ' the same pairing used for RVG_BOVIGE and RVG_IPGMOU.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_RVG_BOVIDE" & Environment.NewLine &
                            "       @CpBovin char(2)," & Environment.NewLine &
                            "       @NumBovin varchar(12)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "  SELECT *" & Environment.NewLine &
                            "  FROM belterex.RVG_BOVIDE" & Environment.NewLine &
                            "  WHERE ((COPAIP=@CpBovin) AND (NUNATI=@NumBovin))" & Environment.NewLine &
                            "END")

        End Sub

        ''' <summary>
        ''' Adds three read procedures over RVG_IPGMOU, keyed by animal, by herd, or by herd at a
        ''' given moment; none of them change data.
        ''' </summary>
        Private Sub Maj_RVG_IPGMOU()

            ' Returns all rows for one animal, oldest DAENCH first, so the history reads forward
            ' in time.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_RVG_IPGMOU_bovin" & Environment.NewLine &
                            "       @CpBovin char(2)," & Environment.NewLine &
                            "       @Bovin varchar(12)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "  SELECT *" & Environment.NewLine &
                            "  FROM belterex.RVG_IPGMOU" & Environment.NewLine &
                            "  WHERE ((COPAIP=@CpBovin) AND (NUNATI=@Bovin)) ORDER BY DAENCH ASC" & Environment.NewLine &
                            "END")

            ' Returns every row recorded against one herd regardless of dates, sorted by country
            ' then animal number so each animal's rows come out together.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_RVG_IPGMOU_cheptel" & Environment.NewLine &
                            "       @CpCheptel char(2)," & Environment.NewLine &
                            "       @Cheptel char(8)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "  SELECT *" & Environment.NewLine &
                            "  FROM belterex.RVG_IPGMOU" & Environment.NewLine &
                            "  WHERE ((COPACH=@CpCheptel) AND (CHEIPG=@Cheptel)) ORDER BY COPAIP ASC, NUNATI ASC" & Environment.NewLine &
                            "END")

            ' Keeps rows whose period contains @DtRecherche: DAENCH must be on or before it, and
            ' DASORT must be either NULL (still open) or strictly after it. For a row with DAENCH
            ' at day 1 and DASORT at day 10, searching day 9 includes it and day 10 excludes it,
            ' so a row that ends on the same day another begins is never counted twice.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_RVG_IPGMOU_dtrech" & Environment.NewLine &
                            "       @CpCheptel char(2)," & Environment.NewLine &
                            "       @Cheptel char(8)," & Environment.NewLine &
                            "       @DtRecherche datetime" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "  SELECT *" & Environment.NewLine &
                            "  FROM belterex.RVG_IPGMOU" & Environment.NewLine &
                            "  WHERE ((COPACH=@CpCheptel) AND (CHEIPG=@Cheptel) AND (DAENCH<=@DtRecherche) AND ((DASORT is NULL) OR (DASORT>@DtRecherche))) ORDER BY COPAIP ASC, NUNATI ASC" & Environment.NewLine &
                            "END")

        End Sub

        ''' <summary>
        ''' Rebuilds the two herd views and adds a lookup over the second. V_RVG_CheptelAsTiers
        ''' reads V_RVG_DernierDetenteur, so the latter is recreated first.
        ''' </summary>
        Private Sub Maj_RVG_Cheptels()

            ' Removing the existing view lets the CREATE VIEW below succeed, since SQL Server
            ' rejects CREATE for a name already in use.
            EnqueueDropView("belterex.V_RVG_DernierDetenteur", True)

            ' Keeps only RVG_CHEPCO rows with COSICO equal to 0. WITH SCHEMABINDING requires the
            ' two-part name belterex.RVG_CHEPCO and an explicit column list. It also blocks
            ' changes to those referenced columns while the view exists.
            EnqueueWithInfo("CREATE VIEW belterex.V_RVG_DernierDetenteur" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT c.COPACH," & Environment.NewLine &
                            "         c.NUCHEP," & Environment.NewLine &
                            "         c.NUDETE," & Environment.NewLine &
                            "         c.DADECO," & Environment.NewLine &
                            "         c.DAFICO" & Environment.NewLine &
                            "  FROM belterex.RVG_CHEPCO c" & Environment.NewLine &
                            "  WHERE c.COSICO=0")

            EnqueueDropView("belterex.V_RVG_CheptelAsTiers", True)

            ' Presents each herd as a third-party record: TypeTiers is always 16, and columns with
            ' no source are NULL so the view keeps a fixed column shape. Both joins are inner
            ' joins. A herd with no row in V_RVG_DernierDetenteur, or whose holder has no
            ' V_RVG_PERSID row, is left out. A herd with two matching holder rows appears twice.
            EnqueueWithInfo("CREATE VIEW belterex.V_RVG_CheptelAsTiers" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT 16 AS TypeTiers," & Environment.NewLine &
                            "         Chep.COPACH AS PaysTiers," & Environment.NewLine &
                            "         Chep.NUCHEP AS NumTiers," & Environment.NewLine &
                            "         ChCo.DADECO AS DtDebutActivite," & Environment.NewLine &
                            "         ChCo.DAFICO AS DtFinActivite," & Environment.NewLine &
                            "         Det.SICIVI AS Civilite," & Environment.NewLine &
                            "         Det.NORASO AS Nom," & Environment.NewLine &
                            "         Det.ADRES1 AS Adresse," & Environment.NewLine &
                            "         Det.ADRES2 AS Adresse2," & Environment.NewLine &
                            "         Det.COPOST AS CPostal," & Environment.NewLine &
                            "         Det.Commune AS Commune," & Environment.NewLine &
                            "         Det.NUTELE AS Tel1," & Environment.NewLine &
                            "         NULL AS Tel2," & Environment.NewLine &
                            "         NULL AS Fax," & Environment.NewLine &
                            "         ChCo.NUDETE AS Detenteur," & Environment.NewLine &
                            "         NULL AS CdBdChab67," & Environment.NewLine &
                            "         NULL AS NumCompta," & Environment.NewLine &
                            "         Det.NUSIPE AS NumSiren," & Environment.NewLine &
                            "         NULL AS CategorieCheptelBovin" & Environment.NewLine &
                            "        FROM belterex.RVG_NUCHEP AS Chep" & Environment.NewLine &
                            "        INNER JOIN belterex.V_RVG_DERNIERDETENTEUR AS ChCo" & Environment.NewLine &
                            "        ON ((Chep.COPACH = ChCo.COPACH) AND (Chep.NUCHEP = ChCo.NUCHEP))" & Environment.NewLine &
                            "        INNER JOIN belterex.V_RVG_PERSID AS Det" & Environment.NewLine &
                            "        ON (ChCo.NUDETE = Det.NUPERS);")

            ' Filters the view on country and herd number. NumTiers comes from NUCHEP, so a herd
            ' number that does not match exactly returns no rows.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_V_RVG_CheptelAsTiers" & Environment.NewLine &
                            "       @PaysTiers char(2)," & Environment.NewLine &
                            "       @NumTiers varchar(12)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "  SELECT * FROM belterex.V_RVG_CheptelAsTiers" & Environment.NewLine &
                            "  WHERE ((PaysTiers=@PaysTiers) AND (NumTiers=@NumTiers));" & Environment.NewLine & Environment.NewLine &
                            "END")

        End Sub

        ''' <summary>
        ''' Rebuilds the holder view from V_RVG_PERSID, then adds a lookup over it. The drop must
        ''' come first for the same naming reason as the herd views.
        ''' </summary>
        Private Sub Maj_RVG_Detenteur()

            EnqueueDropView("belterex.V_RVG_Detenteur", True)

            ' PaysDetenteur is the constant 'FR' on every row rather than a stored value. Columns
            ' with no source, such as Tel2, Fax and Courriel, are NULL so callers see a fixed set
            ' of columns.
            EnqueueWithInfo("CREATE VIEW belterex.V_RVG_Detenteur" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT 'FR' AS PaysDetenteur," & Environment.NewLine &
                            "         det.NUPERS AS NumDetenteur," & Environment.NewLine &
                            "         det.SICIVI AS Civil," & Environment.NewLine &
                            "         det.NORASO AS Nom," & Environment.NewLine &
                            "         det.ADRES1 AS Adresse," & Environment.NewLine &
                            "         det.ADRES2 AS Adresse2," & Environment.NewLine &
                            "         det.COPOST AS CPostal," & Environment.NewLine &
                            "         det.Commune AS Commune," & Environment.NewLine &
                            "         det.NUTELE AS Tel1," & Environment.NewLine &
                            "         NULL AS Tel2," & Environment.NewLine &
                            "         NULL AS Fax," & Environment.NewLine &
                            "         NULL AS Courriel," & Environment.NewLine &
                            "         det.NUSIPE AS Siren" & Environment.NewLine &
                            "  FROM belterex.V_RVG_PERSID det;")

            ' Because PaysDetenteur is always 'FR' in the view, any other @PaysDetenteur value
            ' returns no rows, whatever @NumDetenteur holds.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_V_RVG_Detenteur" & Environment.NewLine &
                            "       @PaysDetenteur char(2)," & Environment.NewLine &
                            "       @NumDetenteur varchar(12)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "  SELECT * FROM belterex.V_RVG_Detenteur" & Environment.NewLine &
                            "  WHERE ((PaysDetenteur=@PaysDetenteur) AND (NumDetenteur=@NumDetenteur));" & Environment.NewLine & Environment.NewLine &
                            "END")

        End Sub

        ''' <summary>
        ''' Rebuilds the herd–holder view over RVG_CHEPCO and adds two lookups, one from each side
        ''' of that link.
        ''' </summary>
        Private Sub Maj_RVG_Conduites()

            EnqueueDropView("belterex.V_RVG_ConduiteCheptel", True)

            ' Unlike V_RVG_DernierDetenteur, it applies no COSICO filter, so every RVG_CHEPCO row
            ' appears. It also sets PaysDetenteur to the constant 'FR', matching V_RVG_Detenteur
            ' so both views join on the same country value.
            EnqueueWithInfo("CREATE VIEW belterex.V_RVG_ConduiteCheptel" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT c.COPACH AS PaysCheptel," & Environment.NewLine &
                            "         c.NUCHEP AS NumCheptel," & Environment.NewLine &
                            "         'FR' AS PaysDetenteur," & Environment.NewLine &
                            "         c.NUDETE AS NumDetenteur," & Environment.NewLine &
                            "         c.DADECO AS DtDebut," & Environment.NewLine &
                            "         c.DAFICO AS DtFin" & Environment.NewLine &
                            "  FROM belterex.RVG_CHEPCO c;")

            ' Lists every holding period of one herd, earliest DtDebut first, so the rows read as
            ' that herd's succession of holders.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_V_RVG_ConduiteCheptel_Cheptel" & Environment.NewLine &
                            "       @PaysCheptel char(2)," & Environment.NewLine &
                            "       @NumCheptel char(8)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "  SELECT * FROM belterex.V_RVG_ConduiteCheptel" & Environment.NewLine &
                            "  WHERE ((PaysCheptel=@PaysCheptel) AND (NumCheptel=@NumCheptel))" & Environment.NewLine &
                            "  ORDER BY DtDebut ASC;" & Environment.NewLine & Environment.NewLine &
                            "END")

            ' Lists every herd held by one holder, earliest DtDebut first. As with
            ' V_RVG_Detenteur, only 'FR' can match @PaysDetenteur, so any other country gives an
            ' empty result.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_V_RVG_ConduiteCheptel_Detenteur" & Environment.NewLine &
                            "       @PaysDetenteur char(2)," & Environment.NewLine &
                            "       @NumDetenteur varchar(12)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "  SELECT * FROM belterex.V_RVG_ConduiteCheptel" & Environment.NewLine &
                            "  WHERE ((PaysDetenteur=@PaysDetenteur) AND (NumDetenteur=@NumDetenteur))" & Environment.NewLine &
                            "  ORDER BY DtDebut ASC;" & Environment.NewLine & Environment.NewLine &
                            "END")

        End Sub

    End Class

End Namespace
