' Rebuilds five SQL Server tables, each with its own insert procedure, and recreates one
' schema-bound view over the last of them. Nothing runs here: each step only queues DDL text on
' the base updater. The constructor gives the base class a worker, a checker and the numbers 83
' and 84. FillSqlCommands then fills the queue by calling five builders in a fixed order, each
' queueing its drops before its creates, so every object is gone before its replacement is
' defined. Because the tables are dropped, they come back empty, and four of the procedures derive
' Cheptel and Departement from the incoming unit code instead of taking them as parameters.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

   ''' <summary>
   ''' Updates to the BELTEREX DATA database from version 83 to version 84
   ''' </summary>
   Friend NotInheritable Class Version0083To0084Updater
      Inherits BaseSqlServerUpdater

      ''' <summary>
      ''' Takes no arguments. Each updater builds its own worker through NewInstance and its own
      ''' checker, and fixes the pair 83 and 84, so this class stays tied to a single step whatever
      ''' database it is run against.
      ''' </summary>
      Public Sub New()
         ' The base constructor receives the worker, the checker and then the two version numbers,
         ' the lower one first.
         MyBase.New(BelterexDataWorker.NewInstance(),
                    New BelterexDataChecker(),
                    83, 84)

      End Sub

      ''' <summary>
      ''' Fills the queue for this step with one builder call per table. No builder touches another
      ''' builder's objects, so the order among the first four is free. The view queued at the end
      ''' of Maj_RVG_NUCHEP reads RVG_NUCHEP, which that same builder recreates just before it.
      ''' </summary>
      Protected Overrides Sub FillSqlCommands()
         ' Rebuilds CL_LAITERIE, keyed by herd and month, whose insert procedure receives every
         ' value as text.
         Create_CL_LAITERIE()
         ' Rebuilds CL_ALIM_DETAIL, keyed by control date, feed code and herd; its procedure
         ' parses the date from text with style 102.
         Create_CL_ALIM_DETAIL()
         ' Rebuilds CL_FE_FICELV, one row per COPAUL and NUMEUL pair, whose procedure takes typed
         ' parameters except for the date.
         Create_CL_FE_FICELV()
         ' Rebuilds CL_FE_FPRFO, whose key adds TYPFOU and the DMAJ text to the COPAUL and NUMEUL
         ' pair.
         Create_CL_FE_FPRFO()
         ' Rebuilds RVG_NUCHEP and then the view over it. The view also joins
         ' V_RVG_DERNIERDETENTEUR and V_RVG_PERSID, which no builder in this step creates, so they
         ' must already exist when the queue runs.
         Maj_RVG_NUCHEP()
      End Sub

      ''' <summary>
      ''' Queues four commands in the order: drop procedure, drop table, create table, create
      ''' procedure. The procedure is created after the table because its INSERT names that table.
      ''' Both drops pass True, the onlyIfExists flag described in Maj_RVG_NUCHEP, so a database
      ''' where these objects are absent still gets through the drops.
      ''' </summary>
      Private Sub Create_CL_LAITERIE()
         ' The procedure is removed ahead of the table it writes to, so the old procedure never
         ' remains alongside a table it no longer matches.
         EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_LAITERIE", True)
         ' Dropping rather than altering means CL_LAITERIE comes back empty, whatever rows it held
         ' before.
         EnqueueDropTable("belterex.CL_LAITERIE", True)

         ' The clustered key (Cheptel, NumMois) uses two NOT NULL columns. With IGNORE_DUP_KEY
         ' OFF, a second insert for the same herd and month raises an error instead of being
         ' skipped. The WITH options spell out SQL Server's defaults. ON [BELTEREX] places the
         ' table on that filegroup, which must exist or CREATE TABLE fails. Value ranges are:
         ' PxBase and PxReel up to 999.999, TB and TP up to 99.9, Buty and Cell -32768 to 32767.
         EnqueueWithInfo(
            "CREATE TABLE belterex.CL_LAITERIE (" & Environment.NewLine &
            "  Buty smallint NULL," & Environment.NewLine &
            "  Cell smallint NULL," & Environment.NewLine &
            "  CodeLaiterie varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
            "  LaiTot int NULL," & Environment.NewLine &
            "  UL char(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  NumMois char(6) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  PxBase decimal(6, 3) NULL," & Environment.NewLine &
            "  PxReel decimal(6, 3) NULL," & Environment.NewLine &
            "  SectCL char(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  TB decimal(3, 1) NULL," & Environment.NewLine &
            "  TOTAL int NULL," & Environment.NewLine &
            "  TP decimal(3, 1) NULL," & Environment.NewLine &
            "  Cheptel char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  Departement char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  CONSTRAINT CL_LAITERIE_pk PRIMARY KEY CLUSTERED (Cheptel, NumMois)" & Environment.NewLine &
            "    WITH (" & Environment.NewLine &
            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
            ")" & Environment.NewLine &
            "ON [BELTEREX]")


         ' Every parameter is varchar(255), and SQL Server converts each one to its column type
         ' during the INSERT. A non-numeric or too large value therefore fails the whole row:
         ' '12.5' fits TB but '123.4' overflows decimal(3, 1). Cheptel is the first 8 characters
         ' of @UL and Departement the first 2, so UL '4455667788991' gives '44556677' and '44'. A
         ' UL shorter than 8 characters is stored whole and space-padded in char(8). Two ULs
         ' sharing their first 8 characters in the same NumMois collide on the key, and a null @UL
         ' fails the NOT NULL columns.
         EnqueueWithInfo(
            "CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_LAITERIE" & Environment.NewLine &
            "     @Buty varchar(255)," & Environment.NewLine &
            "     @Cell varchar(255)," & Environment.NewLine &
            "     @CodeLaiterie varchar(255)," & Environment.NewLine &
            "     @LaiTot varchar(255)," & Environment.NewLine &
            "     @UL varchar(255)," & Environment.NewLine &
            "     @NumMois varchar(255)," & Environment.NewLine &
            "     @PxBase varchar(255)," & Environment.NewLine &
            "     @PxReel varchar(255)," & Environment.NewLine &
            "     @SectCL varchar(255)," & Environment.NewLine &
            "     @TB varchar(255)," & Environment.NewLine &
            "     @TOTAL varchar(255)," & Environment.NewLine &
            "     @TP varchar(255)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     INSERT INTO belterex.CL_LAITERIE" & Environment.NewLine &
            "     	(Buty," & Environment.NewLine &
            "    	 Cell," & Environment.NewLine &
            "    	 CodeLaiterie," & Environment.NewLine &
            "    	 LaiTot," & Environment.NewLine &
            "    	 UL," & Environment.NewLine &
            "    	 NumMois," & Environment.NewLine &
            "    	 PxBase," & Environment.NewLine &
            "         PxReel," & Environment.NewLine &
            "    	 SectCL," & Environment.NewLine &
            "    	 TB," & Environment.NewLine &
            "    	 TOTAL," & Environment.NewLine &
            "    	 TP," & Environment.NewLine &
            "    	 Cheptel," & Environment.NewLine &
            "    	 Departement)" & Environment.NewLine &
            "     VALUES" & Environment.NewLine &
            "     	(@Buty," & Environment.NewLine &
            "    	 @Cell," & Environment.NewLine &
            "    	 @CodeLaiterie," & Environment.NewLine &
            "    	 @LaiTot," & Environment.NewLine &
            "    	 @UL," & Environment.NewLine &
            "    	 @NumMois," & Environment.NewLine &
            "    	 @PxBase," & Environment.NewLine &
            "         @PxReel," & Environment.NewLine &
            "    	 @SectCL," & Environment.NewLine &
            "    	 @TB," & Environment.NewLine &
            "    	 @TOTAL," & Environment.NewLine &
            "    	 @TP," & Environment.NewLine &
            "    	 LEFT(@UL, 8)," & Environment.NewLine &
            "    	 LEFT(@UL, 2));" & Environment.NewLine &
            Environment.NewLine &
            "END")
      End Sub


      ''' <summary>
      ''' Follows the same drop-then-create pattern as Create_CL_LAITERIE, applied to CL_ALIM_DETAIL
      ''' and its insert procedure. Here every column except CatgFour is NOT NULL, so a missing
      ''' value makes the procedure's insert fail rather than storing a null.
      ''' </summary>
      Private Sub Create_CL_ALIM_DETAIL()
         ' Removes the procedure before the table it inserts into, as in the other builders.
         EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_ALIM_DETAIL", True)
         ' Any rows already in CL_ALIM_DETAIL are lost with this drop.
         EnqueueDropTable("belterex.CL_ALIM_DETAIL", True)

         ' UL is varchar(13) here instead of char(13). The key (DaCtle, CodAli, Cheptel) allows
         ' one row per control date, feed code and herd, so two ULs whose first 8 characters match
         ' clash for the same date and feed. The text parameters must fit these ranges: Qte and
         ' Prix up to 99999.9, PctMS 0 to 255, Ufl up to 9.99, Pdie and Pdin -32768 to 32767, Phos
         ' and Calc up to 999.9.
         EnqueueWithInfo(
            "CREATE TABLE belterex.CL_ALIM_DETAIL (" & Environment.NewLine &
            "  UL varchar(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  DaCtle datetime NOT NULL," & Environment.NewLine &
            "  CodAli varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  Libelle varchar(255) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  Qte decimal(6, 1) NOT NULL," & Environment.NewLine &
            "  Prix decimal(6, 1) NOT NULL," & Environment.NewLine &
            "  PctMS tinyint NOT NULL," & Environment.NewLine &
            "  Ufl decimal(3, 2) NOT NULL," & Environment.NewLine &
            "  Pdie smallint NOT NULL," & Environment.NewLine &
            "  Pdin smallint NOT NULL," & Environment.NewLine &
            "  Phos decimal(4, 1) NOT NULL," & Environment.NewLine &
            "  Calc decimal(4, 1) NOT NULL," & Environment.NewLine &
            "  CatgFour varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
            "  Cheptel char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  Departement char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  CONSTRAINT CL_ALIM_DETAIL_pk PRIMARY KEY CLUSTERED (DaCtle, CodAli, Cheptel)" & Environment.NewLine &
            "    WITH (" & Environment.NewLine &
            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
            ")" & Environment.NewLine &
            "ON [BELTEREX]")

         ' @DaCtle is read with CONVERT style 102, the ANSI yyyy.mm.dd layout, whose 10 characters
         ' exactly fill the varchar(10) parameter. Text that SQL Server cannot read as a date in
         ' that style aborts the insert. Numeric values arrive as varchar(20) and are converted
         ' when inserted, so '250' is accepted for PctMS while '256' overflows tinyint. A @UL
         ' longer than 13 characters is cut to 13 when bound to the parameter, before LEFT derives
         ' Cheptel and Departement from it.
         EnqueueWithInfo(
            "CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_ALIM_DETAIL" & Environment.NewLine &
            "      @UL varchar(13)," & Environment.NewLine &
            "      @DaCtle varchar(10)," & Environment.NewLine &
            "      @CodAli varchar(10)," & Environment.NewLine &
            "      @Libelle varchar(255)," & Environment.NewLine &
            "      @Qte varchar(20)," & Environment.NewLine &
            "      @Prix varchar(20)," & Environment.NewLine &
            "      @PctMS varchar(20)," & Environment.NewLine &
            "      @Ufl varchar(20)," & Environment.NewLine &
            "      @Pdie varchar(20)," & Environment.NewLine &
            "      @Pdin varchar(20)," & Environment.NewLine &
            "      @Phos varchar(20)," & Environment.NewLine &
            "      @Calc varchar(20)," & Environment.NewLine &
            "      @CatgFour varchar(10)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     INSERT INTO belterex.CL_ALIM_DETAIL" & Environment.NewLine &
            "     	(UL," & Environment.NewLine &
            "         DaCtle," & Environment.NewLine &
            "         CodAli," & Environment.NewLine &
            "         Libelle," & Environment.NewLine &
            "         Qte," & Environment.NewLine &
            "         Prix," & Environment.NewLine &
            "         PctMS," & Environment.NewLine &
            "         Ufl," & Environment.NewLine &
            "         Pdie," & Environment.NewLine &
            "         Pdin," & Environment.NewLine &
            "         Phos," & Environment.NewLine &
            "         Calc," & Environment.NewLine &
            "         CatgFour," & Environment.NewLine &
            "     	 Cheptel," & Environment.NewLine &
            "    	 Departement)" & Environment.NewLine &
            "     VALUES" & Environment.NewLine &
            "     	(@UL," & Environment.NewLine &
            "         CONVERT(datetime, @DaCtle, 102)," & Environment.NewLine &
            "         @CodAli," & Environment.NewLine &
            "         @Libelle," & Environment.NewLine &
            "         @Qte," & Environment.NewLine &
            "         @Prix," & Environment.NewLine &
            "         @PctMS," & Environment.NewLine &
            "         @Ufl," & Environment.NewLine &
            "         @Pdie," & Environment.NewLine &
            "         @Pdin," & Environment.NewLine &
            "         @Phos," & Environment.NewLine &
            "         @Calc," & Environment.NewLine &
            "         @CatgFour," & Environment.NewLine &
            "    	 LEFT(@UL, 8)," & Environment.NewLine &
            "    	 LEFT(@UL, 2));" & Environment.NewLine &
            Environment.NewLine &
            "END")
      End Sub


      ''' <summary>
      ''' Applies the same four-command rebuild to CL_FE_FICELV, the widest table here. Its
      ''' procedure has one parameter per stored column, apart from the two derived ones.
      ''' </summary>
      Private Sub Create_CL_FE_FICELV()
         ' The procedure goes first because it inserts into the table dropped next.
         EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_FE_FICELV", True)
         ' Recreating the table discards every stored row of CL_FE_FICELV.
         EnqueueDropTable("belterex.CL_FE_FICELV", True)

         ' The key is (COPAUL, NUMEUL) alone, so each pair holds a single row and a repeated
         ' insert for the same pair raises an error. The six MR columns are bit NOT NULL and DMAJ
         ' is NOT NULL, so these must always be supplied; the remaining measures may be null.
         ' Cheptel and Departement are filled from NUMEUL, not from COPAUL.
         EnqueueWithInfo(
            "CREATE TABLE belterex.CL_FE_FICELV (" & Environment.NewLine &
            "  COPAUL char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  NUMEUL char(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  DATEFI datetime NOT NULL," & Environment.NewLine &
            "  NUMICR char(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  SPSAU decimal(5, 1) NULL," & Environment.NewLine &
            "  SPSCOP decimal(5, 1) NULL," & Environment.NewLine &
            "  SPSFP decimal(5, 1) NULL," & Environment.NewLine &
            "  SPSFPP decimal(5, 1) NULL," & Environment.NewLine &
            "  SPSFPT decimal(5, 1) NULL," & Environment.NewLine &
            "  SPSFPM decimal(5, 1) NULL," & Environment.NewLine &
            "  TLEFFM smallint NULL," & Environment.NewLine &
            "  TLAGEM tinyint NULL," & Environment.NewLine &
            "  TLNBGE smallint NULL," & Environment.NewLine &
            "  TVNAIS tinyint NULL," & Environment.NewLine &
            "  TVNBVA smallint NULL," & Environment.NewLine &
            "  TVENGR tinyint NULL," & Environment.NewLine &
            "  TVNBTA smallint NULL," & Environment.NewLine &
            "  TVPRBL smallint NULL," & Environment.NewLine &
            "  TVBVEN tinyint NULL," & Environment.NewLine &
            "  SAENHE tinyint NULL," & Environment.NewLine &
            "  SAENMA tinyint NULL," & Environment.NewLine &
            "  SACPFO tinyint NULL," & Environment.NewLine &
            "  FPENFN smallint NULL," & Environment.NewLine &
            "  FPENFP smallint NULL," & Environment.NewLine &
            "  FPENFK smallint NULL," & Environment.NewLine &
            "  FPCCFU tinyint NULL," & Environment.NewLine &
            "  FPHAFU decimal(5, 1) NULL," & Environment.NewLine &
            "  FPCCLI tinyint NULL," & Environment.NewLine &
            "  FPHALI decimal(5, 1) NULL," & Environment.NewLine &
            "  FPCCPU tinyint NULL," & Environment.NewLine &
            "  FPHAPU decimal(5, 1) NULL," & Environment.NewLine &
            "  MRMAIS bit NOT NULL," & Environment.NewLine &
            "  MRHERB bit NOT NULL," & Environment.NewLine &
            "  MRENSI bit NOT NULL," & Environment.NewLine &
            "  MRFOIN bit NOT NULL," & Environment.NewLine &
            "  MRENRU bit NOT NULL," & Environment.NewLine &
            "  MREGAI bit NOT NULL," & Environment.NewLine &
            "  CSSILO smallint NULL," & Environment.NewLine &
            "  CSBOTT smallint NULL," & Environment.NewLine &
            "  AVFOIN smallint NULL," & Environment.NewLine &
            "  AVPAIL smallint NULL," & Environment.NewLine &
            "  AVHERB smallint NULL," & Environment.NewLine &
            "  AVMAIS smallint NULL," & Environment.NewLine &
            "  AVENRU smallint NULL," & Environment.NewLine &
            "  LGVALA smallint NULL," & Environment.NewLine &
            "  LGBOEU smallint NULL," & Environment.NewLine &
            "  LGTAUR smallint NULL," & Environment.NewLine &
            "  LGGELA smallint NULL," & Environment.NewLine &
            "  LGVEAU smallint NULL," & Environment.NewLine &
            "  LGVAAL smallint NULL," & Environment.NewLine &
            "  CIHARE smallint NULL," & Environment.NewLine &
            "  CIHAPA smallint NULL," & Environment.NewLine &
            "  CIPMBA smallint NULL," & Environment.NewLine &
            "  DMAJ varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  VETOINFO varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine &
            "  INSINFO varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine &
            "  FORALTINFO varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine &
            "  Cheptel char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  Departement char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  CONSTRAINT CL_FE_FICELV_pk PRIMARY KEY CLUSTERED (COPAUL, NUMEUL)" & Environment.NewLine &
            "    WITH (" & Environment.NewLine &
            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
            ")" & Environment.NewLine &
            "ON [BELTEREX]")

         ' Apart from @DATEFI, the parameters carry the column types, so range errors surface when
         ' the caller binds values rather than inside the INSERT. For example, a @TLAGEM of 300 is
         ' out of tinyint range, and each decimal(5, 1) parameter holds at most 9999.9. @DATEFI is
         ' text parsed with style 102, like DaCtle in CL_ALIM_DETAIL. NUMEUL '3311223344556'
         ' yields Cheptel '33112233' and Departement '33'.
         EnqueueWithInfo(
            "CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_FE_FICELV" & Environment.NewLine &
            "      @COPAUL char(2)," & Environment.NewLine &
            "      @NUMEUL char(13)," & Environment.NewLine &
            "      @DATEFI varchar(10)," & Environment.NewLine &
            "      @NUMICR char(5)," & Environment.NewLine &
            "      @SPSAU decimal(5, 1)," & Environment.NewLine &
            "      @SPSCOP decimal(5, 1)," & Environment.NewLine &
            "      @SPSFP decimal(5, 1)," & Environment.NewLine &
            "      @SPSFPP decimal(5, 1)," & Environment.NewLine &
            "      @SPSFPT decimal(5, 1)," & Environment.NewLine &
            "      @SPSFPM decimal(5, 1)," & Environment.NewLine &
            "      @TLEFFM smallint," & Environment.NewLine &
            "      @TLAGEM tinyint," & Environment.NewLine &
            "      @TLNBGE smallint," & Environment.NewLine &
            "      @TVNAIS tinyint," & Environment.NewLine &
            "      @TVNBVA smallint," & Environment.NewLine &
            "      @TVENGR tinyint," & Environment.NewLine &
            "      @TVNBTA smallint," & Environment.NewLine &
            "      @TVPRBL smallint," & Environment.NewLine &
            "      @TVBVEN tinyint," & Environment.NewLine &
            "      @SAENHE tinyint," & Environment.NewLine &
            "      @SAENMA tinyint," & Environment.NewLine &
            "      @SACPFO tinyint," & Environment.NewLine &
            "      @FPENFN smallint," & Environment.NewLine &
            "      @FPENFP smallint," & Environment.NewLine &
            "      @FPENFK smallint," & Environment.NewLine &
            "      @FPCCFU tinyint," & Environment.NewLine &
            "      @FPHAFU decimal(5, 1)," & Environment.NewLine &
            "      @FPCCLI tinyint," & Environment.NewLine &
            "      @FPHALI decimal(5, 1)," & Environment.NewLine &
            "      @FPCCPU tinyint," & Environment.NewLine &
            "      @FPHAPU decimal(5, 1)," & Environment.NewLine &
            "      @MRMAIS bit," & Environment.NewLine &
            "      @MRHERB bit," & Environment.NewLine &
            "      @MRENSI bit," & Environment.NewLine &
            "      @MRFOIN bit," & Environment.NewLine &
            "      @MRENRU bit," & Environment.NewLine &
            "      @MREGAI bit," & Environment.NewLine &
            "      @CSSILO smallint," & Environment.NewLine &
            "      @CSBOTT smallint," & Environment.NewLine &
            "      @AVFOIN smallint," & Environment.NewLine &
            "      @AVPAIL smallint," & Environment.NewLine &
            "      @AVHERB smallint," & Environment.NewLine &
            "      @AVMAIS smallint," & Environment.NewLine &
            "      @AVENRU smallint," & Environment.NewLine &
            "      @LGVALA smallint," & Environment.NewLine &
            "      @LGBOEU smallint," & Environment.NewLine &
            "      @LGTAUR smallint," & Environment.NewLine &
            "      @LGGELA smallint," & Environment.NewLine &
            "      @LGVEAU smallint," & Environment.NewLine &
            "      @LGVAAL smallint," & Environment.NewLine &
            "      @CIHARE smallint," & Environment.NewLine &
            "      @CIHAPA smallint," & Environment.NewLine &
            "      @CIPMBA smallint," & Environment.NewLine &
            "      @DMAJ varchar(30)," & Environment.NewLine &
            "      @VETOINFO varchar(50)," & Environment.NewLine &
            "      @INSINFO varchar(50)," & Environment.NewLine &
            "      @FORALTINFO varchar(50)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     INSERT INTO belterex.CL_FE_FICELV" & Environment.NewLine &
            "     	(COPAUL," & Environment.NewLine &
            "         NUMEUL," & Environment.NewLine &
            "         DATEFI," & Environment.NewLine &
            "         NUMICR," & Environment.NewLine &
            "         SPSAU," & Environment.NewLine &
            "         SPSCOP," & Environment.NewLine &
            "         SPSFP," & Environment.NewLine &
            "         SPSFPP," & Environment.NewLine &
            "         SPSFPT," & Environment.NewLine &
            "         SPSFPM," & Environment.NewLine &
            "         TLEFFM," & Environment.NewLine &
            "         TLAGEM," & Environment.NewLine &
            "         TLNBGE," & Environment.NewLine &
            "         TVNAIS," & Environment.NewLine &
            "         TVNBVA," & Environment.NewLine &
            "         TVENGR," & Environment.NewLine &
            "         TVNBTA," & Environment.NewLine &
            "         TVPRBL," & Environment.NewLine &
            "         TVBVEN," & Environment.NewLine &
            "         SAENHE," & Environment.NewLine &
            "         SAENMA," & Environment.NewLine &
            "         SACPFO," & Environment.NewLine &
            "         FPENFN," & Environment.NewLine &
            "         FPENFP," & Environment.NewLine &
            "         FPENFK," & Environment.NewLine &
            "         FPCCFU," & Environment.NewLine &
            "         FPHAFU," & Environment.NewLine &
            "         FPCCLI," & Environment.NewLine &
            "         FPHALI," & Environment.NewLine &
            "         FPCCPU," & Environment.NewLine &
            "         FPHAPU," & Environment.NewLine &
            "         MRMAIS," & Environment.NewLine &
            "         MRHERB," & Environment.NewLine &
            "         MRENSI," & Environment.NewLine &
            "         MRFOIN," & Environment.NewLine &
            "         MRENRU," & Environment.NewLine &
            "         MREGAI," & Environment.NewLine &
            "         CSSILO," & Environment.NewLine &
            "         CSBOTT," & Environment.NewLine &
            "         AVFOIN," & Environment.NewLine &
            "         AVPAIL," & Environment.NewLine &
            "         AVHERB," & Environment.NewLine &
            "         AVMAIS," & Environment.NewLine &
            "         AVENRU," & Environment.NewLine &
            "         LGVALA," & Environment.NewLine &
            "         LGBOEU," & Environment.NewLine &
            "         LGTAUR," & Environment.NewLine &
            "         LGGELA," & Environment.NewLine &
            "         LGVEAU," & Environment.NewLine &
            "         LGVAAL," & Environment.NewLine &
            "         CIHARE," & Environment.NewLine &
            "         CIHAPA," & Environment.NewLine &
            "         CIPMBA," & Environment.NewLine &
            "         DMAJ," & Environment.NewLine &
            "         VETOINFO," & Environment.NewLine &
            "         INSINFO," & Environment.NewLine &
            "         FORALTINFO," & Environment.NewLine &
            "         Cheptel," & Environment.NewLine &
            "         Departement)" & Environment.NewLine &
            "     VALUES" & Environment.NewLine &
            "     	(@COPAUL," & Environment.NewLine &
            "         @NUMEUL," & Environment.NewLine &
            "         CONVERT(datetime, @DATEFI, 102)," & Environment.NewLine &
            "         @NUMICR," & Environment.NewLine &
            "         @SPSAU," & Environment.NewLine &
            "         @SPSCOP," & Environment.NewLine &
            "         @SPSFP," & Environment.NewLine &
            "         @SPSFPP," & Environment.NewLine &
            "         @SPSFPT," & Environment.NewLine &
            "         @SPSFPM," & Environment.NewLine &
            "         @TLEFFM," & Environment.NewLine &
            "         @TLAGEM," & Environment.NewLine &
            "         @TLNBGE," & Environment.NewLine &
            "         @TVNAIS," & Environment.NewLine &
            "         @TVNBVA," & Environment.NewLine &
            "         @TVENGR," & Environment.NewLine &
            "         @TVNBTA," & Environment.NewLine &
            "         @TVPRBL," & Environment.NewLine &
            "         @TVBVEN," & Environment.NewLine &
            "         @SAENHE," & Environment.NewLine &
            "         @SAENMA," & Environment.NewLine &
            "         @SACPFO," & Environment.NewLine &
            "         @FPENFN," & Environment.NewLine &
            "         @FPENFP," & Environment.NewLine &
            "         @FPENFK," & Environment.NewLine &
            "         @FPCCFU," & Environment.NewLine &
            "         @FPHAFU," & Environment.NewLine &
            "         @FPCCLI," & Environment.NewLine &
            "         @FPHALI," & Environment.NewLine &
            "         @FPCCPU," & Environment.NewLine &
            "         @FPHAPU," & Environment.NewLine &
            "         @MRMAIS," & Environment.NewLine &
            "         @MRHERB," & Environment.NewLine &
            "         @MRENSI," & Environment.NewLine &
            "         @MRFOIN," & Environment.NewLine &
            "         @MRENRU," & Environment.NewLine &
            "         @MREGAI," & Environment.NewLine &
            "         @CSSILO," & Environment.NewLine &
            "         @CSBOTT," & Environment.NewLine &
            "         @AVFOIN," & Environment.NewLine &
            "         @AVPAIL," & Environment.NewLine &
            "         @AVHERB," & Environment.NewLine &
            "         @AVMAIS," & Environment.NewLine &
            "         @AVENRU," & Environment.NewLine &
            "         @LGVALA," & Environment.NewLine &
            "         @LGBOEU," & Environment.NewLine &
            "         @LGTAUR," & Environment.NewLine &
            "         @LGGELA," & Environment.NewLine &
            "         @LGVEAU," & Environment.NewLine &
            "         @LGVAAL," & Environment.NewLine &
            "         @CIHARE," & Environment.NewLine &
            "         @CIHAPA," & Environment.NewLine &
            "         @CIPMBA," & Environment.NewLine &
            "         @DMAJ," & Environment.NewLine &
            "         @VETOINFO," & Environment.NewLine &
            "         @INSINFO," & Environment.NewLine &
            "         @FORALTINFO," & Environment.NewLine &
            "         LEFT(@NUMEUL, 8)," & Environment.NewLine &
            "         LEFT(@NUMEUL, 2));" & Environment.NewLine &
            Environment.NewLine &
            "END")
      End Sub


      ''' <summary>
      ''' Rebuilds CL_FE_FPRFO and its insert procedure in the same drop-then-create order. The
      ''' table holds eight supplied columns plus the two derived from NUMEUL.
      ''' </summary>
      Private Sub Create_CL_FE_FPRFO()
         ' The procedure is dropped before the table it targets.
         EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_FE_FPRFO", True)
         ' The table is recreated empty, so prior rows of CL_FE_FPRFO do not survive.
         EnqueueDropTable("belterex.CL_FE_FPRFO", True)

         ' The key (COPAUL, NUMEUL, TYPFOU, DMAJ) lets one unit keep several rows per TYPFOU as
         ' long as the DMAJ text differs. DMAJ is compared as varchar under the case-insensitive
         ' French_CI_AS collation, so values differing only in letter case or in trailing spaces
         ' count as the same key. All four TMS quantities are NOT NULL and hold up to 9999.9.
         EnqueueWithInfo(
            "CREATE TABLE belterex.CL_FE_FPRFO (" & Environment.NewLine &
            "  COPAUL char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  NUMEUL char(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  TYPFOU tinyint NOT NULL," & Environment.NewLine &
            "  TMSREC decimal(5, 1) NOT NULL," & Environment.NewLine &
            "  TMSRDT decimal(5, 1) NOT NULL," & Environment.NewLine &
            "  TMSACH decimal(5, 1) NOT NULL," & Environment.NewLine &
            "  TMSVEN decimal(5, 1) NOT NULL," & Environment.NewLine &
            "  DMAJ varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  Cheptel char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  Departement char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  CONSTRAINT CL_FE_FPRFO_pk PRIMARY KEY CLUSTERED (COPAUL, NUMEUL, TYPFOU, DMAJ)" & Environment.NewLine &
            "    WITH (" & Environment.NewLine &
            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
            ")" & Environment.NewLine &
            "ON [BELTEREX]")

         ' Uses typed parameters again, with DMAJ passed straight through as text of at most 30
         ' characters. Cheptel and Departement are cut from @NUMEUL as in CL_FE_FICELV, so NUMEUL
         ' '7788990011223' stores '77889900' and '77'.
         EnqueueWithInfo(
            "CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_FE_FPRFO" & Environment.NewLine &
            "      @COPAUL char(2)," & Environment.NewLine &
            "      @NUMEUL char(13)," & Environment.NewLine &
            "      @TYPFOU tinyint," & Environment.NewLine &
            "      @TMSREC decimal(5, 1)," & Environment.NewLine &
            "      @TMSRDT decimal(5, 1)," & Environment.NewLine &
            "      @TMSACH decimal(5, 1)," & Environment.NewLine &
            "      @TMSVEN decimal(5, 1)," & Environment.NewLine &
            "      @DMAJ varchar(30)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     INSERT INTO belterex.CL_FE_FPRFO" & Environment.NewLine &
            "     	(COPAUL," & Environment.NewLine &
            "         NUMEUL," & Environment.NewLine &
            "         TYPFOU," & Environment.NewLine &
            "         TMSREC," & Environment.NewLine &
            "         TMSRDT," & Environment.NewLine &
            "         TMSACH," & Environment.NewLine &
            "         TMSVEN," & Environment.NewLine &
            "         DMAJ," & Environment.NewLine &
            "     	 Cheptel," & Environment.NewLine &
            "    	 Departement)" & Environment.NewLine &
            "     VALUES" & Environment.NewLine &
            "     	(@COPAUL," & Environment.NewLine &
            "         @NUMEUL," & Environment.NewLine &
            "         @TYPFOU," & Environment.NewLine &
            "         @TMSREC," & Environment.NewLine &
            "         @TMSRDT," & Environment.NewLine &
            "         @TMSACH," & Environment.NewLine &
            "         @TMSVEN," & Environment.NewLine &
            "         @DMAJ," & Environment.NewLine &
            "    	 LEFT(@NUMEUL, 8)," & Environment.NewLine &
            "    	 LEFT(@NUMEUL, 2));" & Environment.NewLine &
            Environment.NewLine &
            "END")
      End Sub


      Private Sub Maj_RVG_NUCHEP()
         ' On drop la vue contexte
         EnqueueDropView("belterex.V_RVG_CheptelAsTiers", True)

         ' On drop la Procedure contexte avec onlyIfExists
         ' (si elle existe on la drop, car la table est modifiée, il y a un risque de plantage)
         EnqueueDropProcedure("belterex.sp_SPTBCH_V_RVG_NUCHEP", True)

         ' On drop la Table contexte avec onlyIfExists
         ' (c'est à dire : si elle existe, on la drop (et donc toutes ses données)
         '  comme ça on n'a pas à se poser la question de tester son existence avant de la drop,
         '  et aussi c'est bien, pour la cohérence des données que l'on n'est pas parties en erreur avant,
         '  si jamais les données de la table contexte était mauvaise taper par un utilisateur)
         EnqueueDropTable("belterex.RVG_NUCHEP", True)

         ' On créer la table contexte
         ' (on part sur de bonnes bases puisqu'elle a été vidée ou pas créée du tout)
         EnqueueWithInfo(
            "CREATE TABLE belterex.RVG_NUCHEP (" & Environment.NewLine &
            "  COPACH char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  NUCHEP char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  CHESTU char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  ABOLCH char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  CODORGAINV varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
            "  IPGMOU char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  CHEPID char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  IPG_MAJ datetime NULL," & Environment.NewLine &
            "  DCRE datetime NOT NULL," & Environment.NewLine &
            "  DMAJ datetime NULL," & Environment.NewLine &
            "  CONSTRAINT RVG_NUCHEP_pk PRIMARY KEY CLUSTERED (COPACH, NUCHEP)" & Environment.NewLine &
            "    WITH (" & Environment.NewLine &
            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
            ")" & Environment.NewLine &
            "ON BELTEREX")

         ' On créé la procédure contexte
         EnqueueWithInfo(
            "CREATE PROCEDURE belterex.sp_SPTBCH_V_RVG_NUCHEP" & Environment.NewLine &
            "       @COPACH char(2)," & Environment.NewLine &
            "       @NUCHEP varchar(12)," & Environment.NewLine &
            "       @CHESTU char(1)," & Environment.NewLine &
            "       @ABOLCH char(1)," & Environment.NewLine &
            "       @CODORGAINV varchar(4)," & Environment.NewLine &
            "	   @IPGMOU char(1)," & Environment.NewLine &
            "       @CHEPID char(1)," & Environment.NewLine &
            "       @IPG_MAJ datetime," & Environment.NewLine &
            "       @DCRE datetime," & Environment.NewLine &
            "       @DMAJ datetime" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "     INSERT INTO belterex.RVG_NUCHEP" & Environment.NewLine &
            "           (COPACH," & Environment.NewLine &
            "            NUCHEP," & Environment.NewLine &
            "            CHESTU," & Environment.NewLine &
            "            ABOLCH," & Environment.NewLine &
            "            CODORGAINV," & Environment.NewLine &
            "	        IPGMOU," & Environment.NewLine &
            "            CHEPID," & Environment.NewLine &
            "            IPG_MAJ," & Environment.NewLine &
            "            DCRE," & Environment.NewLine &
            "            DMAJ)" & Environment.NewLine &
            "     VALUES" & Environment.NewLine &
            "           (@COPACH," & Environment.NewLine &
            "            LEFT(@NUCHEP, 8)," & Environment.NewLine &
            "            @CHESTU," & Environment.NewLine &
            "            @ABOLCH," & Environment.NewLine &
            "            @CODORGAINV," & Environment.NewLine &
            "	        @IPGMOU," & Environment.NewLine &
            "            @CHEPID," & Environment.NewLine &
            "            @IPG_MAJ," & Environment.NewLine &
            "            @DCRE," & Environment.NewLine &
            "            @DMAJ);" & Environment.NewLine &
            Environment.NewLine &
            "END")

         ' On re-créé notre vue (enfin !)
         EnqueueWithInfo(
            "CREATE VIEW belterex.V_RVG_CheptelAsTiers" & Environment.NewLine &
            "WITH SCHEMABINDING" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "  SELECT 16 AS TypeTiers," & Environment.NewLine &
            "         Chep.NUCHEP AS NumeroTiers," & Environment.NewLine &
            "         NULL AS ExternalTableId," & Environment.NewLine &
            "         RTRIM(ISNULL(Det.SICIVI,'') + ' ' + ISNULL(Det.NORASO,'')) AS Denomination," & Environment.NewLine &
            "         RTRIM(ISNULL(Det.SICIVI,'') + ' ' + ISNULL(Det.NORASO,'')) AS DenominationCourte," & Environment.NewLine &
            "         RTRIM(ISNULL(Det.SICIVI,'') + ' ' + ISNULL(Det.NORASO,'')) AS Destinataire1," & Environment.NewLine &
            "         NULL AS Destinataire2," & Environment.NewLine &
            "         NULL AS ComplAdresse," & Environment.NewLine &
            "         Det.ADRES1 AS AdresseVoie," & Environment.NewLine &
            "         Det.ADRES2 AS DistribSpeciale," & Environment.NewLine &
            "         Det.COPOST AS CPostal," & Environment.NewLine &
            "         Det.Commune AS Commune," & Environment.NewLine &
            "         'FRANCE' AS Pays," & Environment.NewLine &
            "         Det.NUTELE AS Tel1," & Environment.NewLine &
            "         NULL AS Tel2," & Environment.NewLine &
            "         NULL AS Fax," & Environment.NewLine &
            "         NULL AS Mail," & Environment.NewLine &
            "         ChCo.NUDETE AS NumDetenteur," & Environment.NewLine &
            "         NULL AS CodeOctave," & Environment.NewLine &
            "         Det.NUSIPE AS Siren," & Environment.NewLine &
            "         NULL AS Numagrin," & Environment.NewLine &
            "         ChCo.DADECO AS DtDebActivite," & Environment.NewLine &
            "         ChCo.DAFICO AS DtFinActivite," & Environment.NewLine &
            "         NULL AS CategorieCheptelBovin" & Environment.NewLine &
            "  FROM belterex.RVG_NUCHEP AS Chep" & Environment.NewLine &
            "  INNER JOIN belterex.V_RVG_DERNIERDETENTEUR AS ChCo" & Environment.NewLine &
            "  ON ((Chep.COPACH = ChCo.COPACH) AND (Chep.NUCHEP = ChCo.NUCHEP))" & Environment.NewLine &
            "  INNER JOIN belterex.V_RVG_PERSID AS Det" & Environment.NewLine &
            "  ON (ChCo.NUDETE = Det.NUPERS);")
      End Sub

   End Class

End Namespace
