' Schema update that moves the Belterex SQL Server database from version 54 to version 55.
' FillSqlCommands queues the SQL text in a fixed order. First it adds two statistics procedures on
' belterex.MVT. Then it creates the icmirroir schema and five staging tables inside it. Last, it
' redefines two existing insert procedures so their parameters match the new tables. The inherited
' Enqueue and EnqueueWithInfo calls only collect the commands here. The base updater decides when
' and how they run.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
''' <summary>
''' Updater for one version step, built on BaseSqlServerUpdater. It holds no state of its own.
''' Everything it adds to the database goes through the command queue it fills in FillSqlCommands.
''' </summary>
Friend NotInheritable Class Version0054To0055Updater
    Inherits BaseSqlServerUpdater

#Region "Constructeur"

    Public Sub New()
        ' Passes a new data worker and checker to the base class, along with the version pair 54
        ' and 55. This matches the step named by the class. Each updater built this way gets its
        ' own checker object.
        MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 54, 55)
    End Sub

#End Region ' Constructeur

#Region "Méthodes d'instance"

    ''' <summary>
    ''' The order of the calls matters. The MVT procedures depend on nothing created here, so they
    ''' go first. The schema must exist before any [icmirroir] table is created. The ALTER
    ''' statements come last, after the tables whose column shapes their parameters follow.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        Maj_MVT()

        ' CREATE SCHEMA has to be the first statement of its batch in SQL Server, so it gets a
        ' command of its own. The schema is owned by dbo. Running this step again on a database
        ' that already has the schema fails at this command.
        Enqueue("CREATE SCHEMA [icmirroir] AUTHORIZATION [dbo];")
        ' Must stay after the CREATE SCHEMA command. Every table created here is qualified with
        ' [icmirroir], and that schema has to exist first.
        Ajout_Tables_Mirroir()

        ' Redefines the two insert procedures only after the mirror tables exist. Their parameter
        ' lists repeat those tables' column types and widths.
        Maj_Divers()
    End Sub

    ''' <summary>
    ''' Adds the entry and exit statistics queries on belterex.MVT. Each CREATE PROCEDURE is a
    ''' separate command because it must be alone in its batch. Each one fails if a procedure with
    ''' that name already exists.
    ''' </summary>
    Private Sub Maj_MVT()

        ' Returns the full MVT rows for one farm whose entry date falls in the search window,
        ' ordered by entry date. BETWEEN includes both ends. If @DtFinRech carries a midnight
        ' time, entries later on that last day are left out. Rows with a NULL TDentree, Delai_Entr
        ' or CauseE never match, because comparisons with NULL are not true. @TypeMvtEntree is a
        ' single-character LIKE pattern. Passing '%' accepts any non-null cause, while a letter
        ' keeps only that cause. With @DelaiMin = 0, every row with a non-negative entry delay
        ' passes that test.
        EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_MVT_StatsIPG_Entrees" & Environment.NewLine &
                        "       @CpCheptel char(2)," & Environment.NewLine &
                        "       @Cheptel char(8)," & Environment.NewLine &
                        "       @DtDebRech datetime," & Environment.NewLine &
                        "       @DtFinRech datetime," & Environment.NewLine &
                        "       @DelaiMin int," & Environment.NewLine &
                        "       @TypeMvtEntree varchar(1)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "  SELECT * FROM belterex.MVT" & Environment.NewLine &
                        "  WHERE ((CpCheptel=@CpCheptel)" & Environment.NewLine &
                        "     AND (Cheptel=@Cheptel)" & Environment.NewLine &
                        "     AND (TDentree BETWEEN @DtDebRech AND @DtFinRech)" & Environment.NewLine &
                        "     AND (Delai_Entr>=@DelaiMin)" & Environment.NewLine &
                        "     AND (CauseE like @TypeMvtEntree))" & Environment.NewLine &
                        "  ORDER BY TDentree;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")


        ' Exit-side twin of the entry procedure. It uses the same parameters and checks, applied
        ' to TDsortie, Delai_Sort and CauseS, and orders by TDsortie. Because of SELECT *, both
        ' procedures return whatever columns belterex.MVT has. Callers that read columns by
        ' position depend on that table's layout.
        EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_MVT_StatsIPG_Sorties" & Environment.NewLine &
                        "       @CpCheptel char(2)," & Environment.NewLine &
                        "       @Cheptel char(8)," & Environment.NewLine &
                        "       @DtDebRech datetime," & Environment.NewLine &
                        "       @DtFinRech datetime," & Environment.NewLine &
                        "       @DelaiMin int," & Environment.NewLine &
                        "       @TypeMvtSortie varchar(1)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "  SELECT * FROM belterex.MVT" & Environment.NewLine &
                        "  WHERE ((CpCheptel=@CpCheptel)" & Environment.NewLine &
                        "     AND (Cheptel=@Cheptel)" & Environment.NewLine &
                        "     AND (TDsortie BETWEEN @DtDebRech AND @DtFinRech)" & Environment.NewLine &
                        "     AND (Delai_Sort>=@DelaiMin)" & Environment.NewLine &
                        "     AND (CauseS like @TypeMvtSortie))" & Environment.NewLine &
                        "  ORDER BY TDsortie;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")

    End Sub

    ''' <summary>
    ''' Replaces two insert procedures with ALTER PROCEDURE. Both must already exist from an earlier
    ''' version, or these commands fail. Each new body takes dates as text and fills the Departement
    ''' column itself.
    ''' </summary>
    Private Sub Maj_Divers()

        ' Inserts one address row into belterex.ADR. The parameter names, nvarchar types and
        ' widths are those of icmirroir.V_ADR, so a mirror row can be passed column for column.
        ' TDFin arrives as text of at most 10 characters. CONVERT with style 102 reads it in the
        ' ANSI yyyy.mm.dd form, and a NULL TDFin stays NULL. Departement is the first two
        ' characters of the farm number: Cheptel '12345678' stores '12'.
        EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_ADR" & Environment.NewLine &
                        "       @CpCheptel char(2)," & Environment.NewLine &
                        "       @Cheptel char(8)," & Environment.NewLine &
                        "       @Civil nvarchar(4)," & Environment.NewLine &
                        "       @Nom nvarchar(30)," & Environment.NewLine &
                        "       @Tel1 nvarchar(20)," & Environment.NewLine &
                        "       @Tel2 nvarchar(20)," & Environment.NewLine &
                        "       @Fax nvarchar(20)," & Environment.NewLine &
                        "       @Adresse nvarchar(30)," & Environment.NewLine &
                        "       @Adresse2 nvarchar(30)," & Environment.NewLine &
                        "       @CPostal nvarchar(5)," & Environment.NewLine &
                        "       @Commune nvarchar(30)," & Environment.NewLine &
                        "       @TDFin nvarchar(10)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "     INSERT INTO belterex.ADR" & Environment.NewLine &
                        "         (CpCheptel," & Environment.NewLine &
                        "          Cheptel," & Environment.NewLine &
                        "          Civil," & Environment.NewLine &
                        "          Nom," & Environment.NewLine &
                        "          Tel1," & Environment.NewLine &
                        "          Tel2," & Environment.NewLine &
                        "          Fax," & Environment.NewLine &
                        "          Adresse," & Environment.NewLine &
                        "          Adresse2," & Environment.NewLine &
                        "          CPostal," & Environment.NewLine &
                        "          Commune," & Environment.NewLine &
                        "          TDFin," & Environment.NewLine &
                        "          Departement)" & Environment.NewLine &
                        "     VALUES" & Environment.NewLine &
                        "         (@CpCheptel," & Environment.NewLine &
                        "          @Cheptel," & Environment.NewLine &
                        "          @Civil," & Environment.NewLine &
                        "          @Nom," & Environment.NewLine &
                        "          @Tel1," & Environment.NewLine &
                        "          @Tel2," & Environment.NewLine &
                        "          @Fax," & Environment.NewLine &
                        "          @Adresse," & Environment.NewLine &
                        "          @Adresse2," & Environment.NewLine &
                        "          @CPostal," & Environment.NewLine &
                        "          @Commune," & Environment.NewLine &
                        "          CONVERT(datetime, @TDFin, 102)," & Environment.NewLine &
                        "          LEFT(@Cheptel,2));" & Environment.NewLine &
                        Environment.NewLine &
                        "END")


        ' Inserts one contact row into belterex.PCO. The parameter list matches icmirroir.VS_PCO,
        ' including Pays in place of CpCheptel and varchar rather than nvarchar. Both TDDebut and
        ' TDFin are converted from text with style 102. Text that SQL Server cannot read as a date
        ' makes the insert fail. Departement again takes LEFT(@Cheptel,2), so it follows the farm
        ' number and not Pays.
        EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_VS_PCO" & Environment.NewLine &
                        "       @Pays char(2)," & Environment.NewLine &
                        "       @Cheptel char(8)," & Environment.NewLine &
                        "       @Civil varchar(4)," & Environment.NewLine &
                        "       @Nom varchar(30)," & Environment.NewLine &
                        "       @Tel1 varchar(30)," & Environment.NewLine &
                        "       @Tel2 varchar(20)," & Environment.NewLine &
                        "       @Fax varchar(20)," & Environment.NewLine &
                        "       @Adresse varchar(30)," & Environment.NewLine &
                        "       @Adresse2 varchar(30)," & Environment.NewLine &
                        "       @CPostal varchar(5)," & Environment.NewLine &
                        "       @Commune varchar(30)," & Environment.NewLine &
                        "       @Courriel varchar(50)," & Environment.NewLine &
                        "       @Detenteur varchar(12)," & Environment.NewLine &
                        "       @TDDebut varchar(30)," & Environment.NewLine &
                        "       @TDFin varchar(30)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "     INSERT INTO belterex.PCO" & Environment.NewLine &
                        "         (Pays," & Environment.NewLine &
                        "          Cheptel," & Environment.NewLine &
                        "          Civil," & Environment.NewLine &
                        "          Nom," & Environment.NewLine &
                        "          Tel1," & Environment.NewLine &
                        "          Tel2," & Environment.NewLine &
                        "          Fax," & Environment.NewLine &
                        "          Adresse," & Environment.NewLine &
                        "          Adresse2," & Environment.NewLine &
                        "          CPostal," & Environment.NewLine &
                        "          Commune," & Environment.NewLine &
                        "          Courriel," & Environment.NewLine &
                        "          Detenteur," & Environment.NewLine &
                        "          TDDebut," & Environment.NewLine &
                        "          TDFin," & Environment.NewLine &
                        "          Departement)" & Environment.NewLine &
                        "     VALUES" & Environment.NewLine &
                        "         (@Pays," & Environment.NewLine &
                        "          @Cheptel," & Environment.NewLine &
                        "          @Civil," & Environment.NewLine &
                        "          @Nom," & Environment.NewLine &
                        "          @Tel1," & Environment.NewLine &
                        "          @Tel2," & Environment.NewLine &
                        "          @Fax," & Environment.NewLine &
                        "          @Adresse," & Environment.NewLine &
                        "          @Adresse2," & Environment.NewLine &
                        "          @CPostal," & Environment.NewLine &
                        "          @Commune," & Environment.NewLine &
                        "          @Courriel," & Environment.NewLine &
                        "          @Detenteur," & Environment.NewLine &
                        "          CONVERT(datetime, @TDDebut, 102)," & Environment.NewLine &
                        "          CONVERT(datetime, @TDFin, 102)," & Environment.NewLine &
                        "          LEFT(@Cheptel,2));" & Environment.NewLine &
                        Environment.NewLine &
                        "END")


    End Sub


    ''' <summary>
    ''' Creates the mirror copies of the address, farm, number, contact and production tables. Dates
    ''' are kept as text here, not as datetime. The insert procedures above convert them when the
    ''' data is written to the belterex tables. All text columns use French_CI_AS, so keys and
    ''' comparisons ignore case.
    ''' </summary>
    Private Sub Ajout_Tables_Mirroir()

        ' Address mirror keyed on (CpCheptel, Cheptel), so each farm can have at most one row.
        ' IGNORE_DUP_KEY = OFF means a second row for the same farm raises an error instead of
        ' being silently dropped. The text widths are the parameter widths of sp_SPTBCH_V_ADR.
        ' TDFin holds 10 characters, exactly a yyyy.mm.dd value.
        EnqueueWithInfo("CREATE TABLE [icmirroir].[V_ADR] (" & Environment.NewLine &
                        "  [CpCheptel] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Civil] nvarchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Nom] nvarchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Tel1] nvarchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Tel2] nvarchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Fax] nvarchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Adresse] nvarchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Adresse2] nvarchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [CPostal] nvarchar(5) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Commune] nvarchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [TDFin] nvarchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  CONSTRAINT [V_ADR_pk] PRIMARY KEY CLUSTERED ([CpCheptel], [Cheptel])" & Environment.NewLine &
                        "    WITH (" & Environment.NewLine &
                        "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                        "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                        ")" & Environment.NewLine &
                        "ON [PRIMARY]")

        ' Farm-detail mirror with the same key as V_ADR, so the two tables can be joined one to
        ' one on (CpCheptel, Cheptel). Almost every column is a nullable bit flag or text. Apart
        ' from the key, only TypExp is NOT NULL, so each loaded row must supply it. The date-like
        ' columns are text of two widths: 30 characters for TDFin and TDCrea, 10 for the others.
        EnqueueWithInfo("CREATE TABLE [icmirroir].[V_CHS] (" & Environment.NewLine &
                        "  [CpCheptel] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [AdhCCBV] bit NULL," & Environment.NewLine &
                        "  [AdhFil] bit NULL," & Environment.NewLine &
                        "  [AdhCIA] bit NULL," & Environment.NewLine &
                        "  [AdhGDS] bit NULL," & Environment.NewLine &
                        "  [AtelEngr] bit NULL," & Environment.NewLine &
                        "  [ProdComm] bit NULL," & Environment.NewLine &
                        "  [ProdEmb] bit NULL," & Environment.NewLine &
                        "  [GenVia] bit NULL," & Environment.NewLine &
                        "  [GenLai] bit NULL," & Environment.NewLine &
                        "  [ProdRepro] bit NULL," & Environment.NewLine &
                        "  [NaisEngr] bit NULL," & Environment.NewLine &
                        "  [VacLai] bit NULL," & Environment.NewLine &
                        "  [VeauSSMer] bit NULL," & Environment.NewLine &
                        "  [VeauSev] bit NULL," & Environment.NewLine &
                        "  [Upra1] nvarchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [RespIden] bit NULL," & Environment.NewLine &
                        "  [CaprinLai] bit NULL," & Environment.NewLine &
                        "  [CaprinVia] bit NULL," & Environment.NewLine &
                        "  [Chevaux] bit NULL," & Environment.NewLine &
                        "  [AviCuni] bit NULL," & Environment.NewLine &
                        "  [Apicult] bit NULL," & Environment.NewLine &
                        "  [Piscicult] bit NULL," & Environment.NewLine &
                        "  [TDFin] nvarchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [TDCrea] nvarchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [FlagDAB] bit NULL," & Environment.NewLine &
                        "  [Habilit] bit NULL," & Environment.NewLine &
                        "  [AdhCL] bit NULL," & Environment.NewLine &
                        "  [NumComp] int NULL," & Environment.NewLine &
                        "  [OvinLai] bit NULL," & Environment.NewLine &
                        "  [OvinVia] bit NULL," & Environment.NewLine &
                        "  [PorcEngr] bit NULL," & Environment.NewLine &
                        "  [PorcNaisEng] bit NULL," & Environment.NewLine &
                        "  [PorcNais] bit NULL," & Environment.NewLine &
                        "  [VeauBouc] bit NULL," & Environment.NewLine &
                        "  [NaisBrout] bit NULL," & Environment.NewLine &
                        "  [NumVeto] nvarchar(6) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Agenthabit] nvarchar(8) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [AgentVisite] nvarchar(8) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Clerib] nvarchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Banque] nvarchar(5) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Guichet] nvarchar(5) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [NoCompte] nvarchar(11) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [DerNumFolEdi] int NULL," & Environment.NewLine &
                        "  [DerNumFolSai] int NULL," & Environment.NewLine &
                        "  [TDaAniLivBov] nvarchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [TDaDerEdiLivBov] nvarchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [CodEdiRecap] bit NULL," & Environment.NewLine &
                        "  [TypeRecap] char(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [TDaAniListe] nvarchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [TDaDerEdiListe] nvarchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [IndMarq] nvarchar(7) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [LambX] nvarchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [LambY] nvarchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [LambRef] nvarchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [TypExp] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [GrpV] nvarchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [MdpNet] nvarchar(15) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [BovPens] bit NULL," & Environment.NewLine &
                        "  [GerBovLait] bit NULL," & Environment.NewLine &
                        "  [GerBovVian] bit NULL," & Environment.NewLine &
                        "  [GerBovEngr] bit NULL," & Environment.NewLine &
                        "  [GerBovRepr] bit NULL," & Environment.NewLine &
                        "  [GerBovComm] bit NULL," & Environment.NewLine &
                        "  [GerBovVeauSev] bit NULL," & Environment.NewLine &
                        "  [GerBovVeauBou] bit NULL," & Environment.NewLine &
                        "  [GerBovPens] bit NULL," & Environment.NewLine &
                        "  [GerPorEngr] bit NULL," & Environment.NewLine &
                        "  [GerPorNais] bit NULL," & Environment.NewLine &
                        "  [GerCaprin] bit NULL," & Environment.NewLine &
                        "  [GerOvin] bit NULL," & Environment.NewLine &
                        "  [GerChevaux] bit NULL," & Environment.NewLine &
                        "  [GerAviCuni] bit NULL," & Environment.NewLine &
                        "  [GerApiCult] bit NULL," & Environment.NewLine &
                        "  [GerPiscicult] bit NULL," & Environment.NewLine &
                        "  [TDContratDet] varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [HabilR2] bit NULL," & Environment.NewLine &
                        "  [Electro] varchar(3) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [TDContratCPB] varchar(10) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  CONSTRAINT [V_CHS_pk] PRIMARY KEY CLUSTERED ([CpCheptel], [Cheptel])" & Environment.NewLine &
                        "    WITH (" & Environment.NewLine &
                        "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                        "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                        ")" & Environment.NewLine &
                        "ON [PRIMARY]")

        ' Number mirror for holders, identified by Pays and Detenteur rather than by farm. It has
        ' no primary key or index. Identical rows can be inserted more than once, and lookups scan
        ' the whole table. TdFin may be NULL while TdDebut may not, so an open period has a start
        ' but no end.
        EnqueueWithInfo("CREATE TABLE [icmirroir].[VS_NUMDET] (" & Environment.NewLine &
                        "  [Pays] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Detenteur] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [TypeNum] char(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Numero] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [TdDebut] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [TdFin] varchar(10) COLLATE French_CI_AS NULL" & Environment.NewLine &
                        ")" & Environment.NewLine &
                        "ON [PRIMARY]")

        ' Same layout as VS_NUMDET, but tied to the farm through Cheptel instead of the holder. It
        ' also has no key, so nothing here stops duplicate numbers for one farm and type.
        EnqueueWithInfo("CREATE TABLE [icmirroir].[VS_NUMEXP] (" & Environment.NewLine &
                        "  [Pays] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [TypeNum] char(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Numero] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [TdDebut] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [TdFin] varchar(10) COLLATE French_CI_AS NULL" & Environment.NewLine &
                        ")" & Environment.NewLine &
                        "ON [PRIMARY]")

        ' Contact mirror whose key is (Pays, Cheptel, Detenteur, TDDebut). One farm can therefore
        ' hold several contacts, or the same contact over several periods. TDDebut is text, so the
        ' key compares strings, not dates. One day written with different separators or padding
        ' gives two distinct rows. Nom, CPostal, Commune, Detenteur and TDDebut must be supplied,
        ' while sp_SPTBCH_VS_PCO accepts NULL for each of them.
        EnqueueWithInfo("CREATE TABLE [icmirroir].[VS_PCO] (" & Environment.NewLine &
                        "  [Pays] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Civil] varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Nom] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Tel1] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Tel2] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Fax] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Adresse] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Adresse2] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [CPostal] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Commune] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Courriel] varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Detenteur] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [TDDebut] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [TDFin] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  CONSTRAINT [VS_PCO_pk] PRIMARY KEY CLUSTERED ([Pays], [Cheptel], [Detenteur], [TDDebut])" & Environment.NewLine &
                        "    WITH (" & Environment.NewLine &
                        "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                        "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                        ")" & Environment.NewLine &
                        "ON [PRIMARY]")

        ' Production-period mirror: one species code per row, with a start text date and an
        ' optional end text date. It has no key, so several periods for the same farm and species
        ' are allowed, and so are exact duplicates.
        EnqueueWithInfo("CREATE TABLE [icmirroir].[VS_PRD] (" & Environment.NewLine &
                        "  [CpCheptel] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Espece] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [TDDebPr] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [TDFinPr] varchar(10) COLLATE French_CI_AS NULL" & Environment.NewLine &
                        ")" & Environment.NewLine &
                        "ON [PRIMARY]")

    End Sub

#End Region ' Méthodes d'instance


End Class
End Namespace
