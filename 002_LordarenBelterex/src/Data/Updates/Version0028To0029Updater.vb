Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' This class moves the database schema from version 28 to 29. It recreates the milk-recording,
    ''' reflet, breeding-event, census and mail objects, and it adds Departement to CL_ECHANGE. The
    ''' statements depend on one another, so they run in the order they are queued.
    ''' </summary>
    Friend NotInheritable Class Version0028To0029Updater

        Inherits BaseSqlServerUpdater

#Region " Constructors "

        ''' <summary>
        ''' Takes no arguments and builds everything the base updater receives: a worker from
        ''' BelterexDataWorker.NewInstance() and a new BelterexDataChecker, so each instance of this
        ''' updater gets its own pair. Nothing is queued here; the statements are queued in
        ''' FillSqlCommands.
        ''' </summary>
        Public Sub New()
            ' The two numbers are the schema versions this class goes from and to, and they match
            ' the class name.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 28, 29)
        End Sub

#End Region 'Constructors

#Region " Protected Methods "

        ''' <summary>
        ''' Each view and procedure definition is queued as its own string, because CREATE VIEW,
        ''' CREATE PROCEDURE and ALTER PROCEDURE must each be the first statement of a batch. Drops
        ''' come before the objects they would block, and dependent objects are created after the
        ''' objects they read.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Dropping CL_UL discards every row it held, and the table is recreated empty just
            ' below.
            EnqueueDropTable("belterex.CL_UL", True)
            ' Departement and Cheptel are NOT NULL, but the insert procedure below never receives
            ' them: it derives both from UL. CL_UL_pk on (UL, TDaCrea) allows the same UL once per
            ' creation date. The table goes to the BELTEREX filegroup, which must exist in the
            ' target database.
            EnqueueWithInfo("CREATE TABLE [belterex].[CL_UL] (" & vbNewLine &
                            "  [AdhCIA] bit NULL," & vbNewLine &
                            "  [AdhCL] bit NOT NULL," & vbNewLine &
                            "  [AdhFil] bit NOT NULL," & vbNewLine &
                            "  [AdhGDS] bit NOT NULL," & vbNewLine &
                            "  [BorInf] int NULL," & vbNewLine &
                            "  [BorSup] int NULL," & vbNewLine &
                            "  [CodCLEF] bit NULL," & vbNewLine &
                            "  [CodLaiterie] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [CodNbTraiObSer] char(1) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [CodPreRobTrai] bit NOT NULL," & vbNewLine &
                            "  [CodRespMesur] char(1) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [CodTypAdh] varchar(1) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [GrouAli] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [GrouPro] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [HeuTraiMat] varchar(4) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [HeuTraiSoi] varchar(4) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [LibGrou] varchar(35) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [LibLaite] varchar(35) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [LibTypAdh] varchar(35) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [LibTypInstal] varchar(35) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [LibZone] varchar(35) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [NatureContrat] char(1) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [NbPass] tinyint NOT NULL," & vbNewLine &
                            "  [NbPostTrai] tinyint NULL," & vbNewLine &
                            "  [SectCL] varchar(3) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [TDaCes] datetime NULL," & vbNewLine &
                            "  [TDaCrea] datetime NOT NULL," & vbNewLine &
                            "  [TDaValCLEF] datetime NULL," & vbNewLine &
                            "  [TypInstal] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [UL] varchar(13) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [ZoneCL] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [Departement] varchar(2) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [DoubleEch] bit NOT NULL," & vbNewLine &
                            "  [Region] varchar(3) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [LibRegion] varchar(35) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [EditionFIVL] varchar(1) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [LeucoFax1] varchar(20) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [LeucoFax2] varchar(20) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [LeucoMail1] varchar(100) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [LeucoMail2] varchar(100) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [LeucoSMS1] varchar(45) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [LeucoSMS2] varchar(45) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [TDaValRobot] datetime NULL," & vbNewLine &
                            "  CONSTRAINT [CL_UL_pk] PRIMARY KEY CLUSTERED ([UL], [TDaCrea])" & vbNewLine &
                            ")" & vbNewLine &
                            "ON [BELTEREX]")
            ' Indexes go to the INDEX filegroup while the tables sit on BELTEREX, so both
            ' filegroups must exist. DROP_EXISTING = OFF makes the statement fail if an index with
            ' this name already exists, which cannot happen on the table just recreated. ONLINE =
            ' OFF locks the table during the build, which is immediate on an empty table.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [CL_UL_idx] ON [belterex].[CL_UL]" & vbNewLine &
                            "  ([CodTypAdh])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")
            ' Cheptel is filled only by the insert procedure, from the first 8 characters of UL,
            ' so filtering on Cheptel goes through this index instead of scanning UL.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [CL_UL_idx2] ON [belterex].[CL_UL]" & vbNewLine &
                            "  ([Cheptel])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")
            ' Departement is the first 2 characters of UL, set by the insert procedure, and this
            ' index serves filtering by department.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [CL_UL_idx3] ON [belterex].[CL_UL]" & vbNewLine &
                            "  ([Departement])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")
            ' SectCL is supplied by the caller and is NOT NULL, so every row is covered by this
            ' index.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [CL_UL_idx4] ON [belterex].[CL_UL]" & vbNewLine &
                            "  ([SectCL])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")
            ' ALTER PROCEDURE fails if sp_SPTBCH_V_CL_UL does not already exist, and it keeps the
            ' permissions granted on it. Departement and Cheptel are not parameters. They are cut
            ' from @UL: the first 2 characters give Departement and the first 8 give Cheptel. For
            ' a UL of "ABCDEFGHIJKLM", that stores "AB" and "ABCDEFGH". The one-character flag
            ' parameters go into bit columns by implicit conversion, so callers send '0' or '1'.
            ' @NbPass and @NbPostTrai are int, but the columns are tinyint, so a value outside 0
            ' to 255 fails the insert. Date strings are read with style 102 (yyyy.mm.dd). There is
            ' no existence check, so a second row with the same UL and TDaCrea violates CL_UL_pk.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_UL" & vbNewLine &
                            "      @AdhCIA varchar(1)," & vbNewLine &
                            "      @AdhCL varchar(1)," & vbNewLine &
                            "      @AdhFil varchar(1)," & vbNewLine &
                            "      @AdhGDS varchar(1)," & vbNewLine &
                            "      @BorInf int," & vbNewLine &
                            "      @BorSup int," & vbNewLine &
                            "      @CodCLEF varchar(1)," & vbNewLine &
                            "      @CodLaiterie varchar(2)," & vbNewLine &
                            "      @CodNbTraiObSer char(1)," & vbNewLine &
                            "      @CodPreRobTrai char(1)," & vbNewLine &
                            "      @CodRespMesur char(1)," & vbNewLine &
                            "      @CodTypAdh varchar(1)," & vbNewLine &
                            "      @DoubleEch bit," & vbNewLine &
                            "      @GrouAli varchar(2)," & vbNewLine &
                            "      @GrouPro varchar(2)," & vbNewLine &
                            "      @HeuTraiMat varchar(4)," & vbNewLine &
                            "      @HeuTraiSoi varchar(4)," & vbNewLine &
                            "      @LibGrou varchar(35)," & vbNewLine &
                            "      @LibLaite varchar(35)," & vbNewLine &
                            "      @LibTypAdh varchar(35)," & vbNewLine &
                            "      @LibTypInstal varchar(35)," & vbNewLine &
                            "      @LibZone varchar(35)," & vbNewLine &
                            "      @NatureContrat varchar(1)," & vbNewLine &
                            "      @NbPass int," & vbNewLine &
                            "      @NbPostTrai int," & vbNewLine &
                            "      @SectCL varchar(3)," & vbNewLine &
                            "      @TDaCes varchar(10)," & vbNewLine &
                            "      @TDaCrea varchar(10)," & vbNewLine &
                            "      @TDaValCLEF varchar(10)," & vbNewLine &
                            "      @TypInstal varchar(2)," & vbNewLine &
                            "      @UL varchar(13)," & vbNewLine &
                            "      @ZoneCL varchar(2)," & vbNewLine &
                            "      @Region varchar(3)," & vbNewLine &
                            "      @LibRegion varchar(35)," & vbNewLine &
                            "      @EditionFIVL varchar(1)," & vbNewLine &
                            "      @LeucoFax1 varchar(20)," & vbNewLine &
                            "      @LeucoFax2 varchar(20)," & vbNewLine &
                            "      @LeucoMail1 varchar(100)," & vbNewLine &
                            "      @LeucoMail2 varchar(100)," & vbNewLine &
                            "      @LeucoSMS1 varchar(45)," & vbNewLine &
                            "      @LeucoSMS2 varchar(45)," & vbNewLine &
                            "      @TDaValRobot varchar(10)" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "     INSERT INTO belterex.CL_UL" & vbNewLine &
                            "           (AdhCIA," & vbNewLine &
                            "            AdhCL," & vbNewLine &
                            "            AdhFil," & vbNewLine &
                            "            AdhGDS," & vbNewLine &
                            "            BorInf," & vbNewLine &
                            "            BorSup," & vbNewLine &
                            "            CodCLEF," & vbNewLine &
                            "            CodLaiterie," & vbNewLine &
                            "            CodNbTraiObSer," & vbNewLine &
                            "            CodPreRobTrai," & vbNewLine &
                            "            CodRespMesur," & vbNewLine &
                            "            CodTypAdh," & vbNewLine &
                            "            DoubleEch," & vbNewLine &
                            "            GrouAli," & vbNewLine &
                            "            GrouPro," & vbNewLine &
                            "            HeuTraiMat," & vbNewLine &
                            "            HeuTraiSoi," & vbNewLine &
                            "            LibGrou," & vbNewLine &
                            "            LibLaite," & vbNewLine &
                            "            LibTypAdh," & vbNewLine &
                            "            LibTypInstal," & vbNewLine &
                            "            LibZone," & vbNewLine &
                            "            NatureContrat," & vbNewLine &
                            "            NbPass," & vbNewLine &
                            "            NbPostTrai," & vbNewLine &
                            "            SectCL ," & vbNewLine &
                            "            TDaCes," & vbNewLine &
                            "            TDaCrea," & vbNewLine &
                            "            TDaValCLEF," & vbNewLine &
                            "            TypInstal," & vbNewLine &
                            "            UL," & vbNewLine &
                            "            ZoneCL," & vbNewLine &
                            "            Departement," & vbNewLine &
                            "            Cheptel," & vbNewLine &
                            "            Region," & vbNewLine &
                            "            LibRegion," & vbNewLine &
                            "            EditionFIVL," & vbNewLine &
                            "            LeucoFax1," & vbNewLine &
                            "            LeucoFax2," & vbNewLine &
                            "            LeucoMail1," & vbNewLine &
                            "            LeucoMail2," & vbNewLine &
                            "            LeucoSMS1," & vbNewLine &
                            "            LeucoSMS2," & vbNewLine &
                            "            TDaValRobot)" & vbNewLine &
                            "     VALUES" & vbNewLine &
                            "           (@AdhCIA," & vbNewLine &
                            "            @AdhCL," & vbNewLine &
                            "            @AdhFil," & vbNewLine &
                            "            @AdhGDS," & vbNewLine &
                            "            @BorInf," & vbNewLine &
                            "            @BorSup," & vbNewLine &
                            "            @CodCLEF," & vbNewLine &
                            "            @CodLaiterie," & vbNewLine &
                            "            @CodNbTraiObSer," & vbNewLine &
                            "            @CodPreRobTrai," & vbNewLine &
                            "            @CodRespMesur," & vbNewLine &
                            "            @CodTypAdh," & vbNewLine &
                            "            @DoubleEch," & vbNewLine &
                            "            @GrouAli," & vbNewLine &
                            "            @GrouPro," & vbNewLine &
                            "            @HeuTraiMat," & vbNewLine &
                            "            @HeuTraiSoi," & vbNewLine &
                            "            @LibGrou," & vbNewLine &
                            "            @LibLaite," & vbNewLine &
                            "            @LibTypAdh," & vbNewLine &
                            "            @LibTypInstal," & vbNewLine &
                            "            @LibZone," & vbNewLine &
                            "            @NatureContrat," & vbNewLine &
                            "            @NbPass," & vbNewLine &
                            "            @NbPostTrai," & vbNewLine &
                            "            @SectCL ," & vbNewLine &
                            "            CONVERT(datetime, @TDaCes, 102)," & vbNewLine &
                            "            CONVERT(datetime, @TDaCrea, 102)," & vbNewLine &
                            "            CONVERT(datetime, @TDaValCLEF, 102)," & vbNewLine &
                            "            @TypInstal," & vbNewLine &
                            "            @UL," & vbNewLine &
                            "            @ZoneCL," & vbNewLine &
                            "            LEFT(@UL, 2)," & vbNewLine &
                            "            LEFT(@UL, 8)," & vbNewLine &
                            "            @Region," & vbNewLine &
                            "            @LibRegion," & vbNewLine &
                            "            @EditionFIVL," & vbNewLine &
                            "            @LeucoFax1," & vbNewLine &
                            "            @LeucoFax2," & vbNewLine &
                            "            @LeucoMail1," & vbNewLine &
                            "            @LeucoMail2," & vbNewLine &
                            "            @LeucoSMS1," & vbNewLine &
                            "            @LeucoSMS2," & vbNewLine &
                            "            CONVERT(datetime, @TDaValRobot, 102))" & vbNewLine &
                            vbNewLine &
                            "END")

            ' TRUNCATE raises an error on a missing table, so these two statements expect
            ' CL_REFLET_D and CL_REFLET_H to be present when this step starts. Both tables are
            ' emptied here and dropped just below, so no rows of either survive this step.
            Enqueue("TRUNCATE TABLE belterex.CL_REFLET_D;")
            ' The H table is emptied in the same way as the D table. Both tables are dropped a few
            ' statements later, so the order of these two truncates does not matter. Swapping them
            ' changes nothing in the final schema.
            Enqueue("TRUNCATE TABLE belterex.CL_REFLET_H;")
            ' V_CL_REFLETS is created WITH SCHEMABINDING over both CL_REFLET tables, so the tables
            ' cannot be dropped while it exists. This drop has to stay ahead of the two table
            ' drops. The view is rebuilt only after both new tables exist.
            EnqueueDropView("belterex.V_CL_REFLETS", True)
            ' This drop is allowed only because V_CL_REFLETS was removed just before.
            EnqueueDropTable("belterex.CL_REFLET_D", True)
            ' Like the D table, this drop depends on the view being gone.
            EnqueueDropTable("belterex.CL_REFLET_H", True)
            ' CL_REFLET_D and CL_REFLET_H share the same columns, in the same order and with the
            ' same types. V_CL_REFLETS and the two insert procedures depend on that. The key (UL,
            ' DaCtle) allows one row per unit and control date.
            EnqueueWithInfo("CREATE TABLE [belterex].[CL_REFLET_D] (" & vbNewLine &
                            "  [Adresse] varchar(30) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [Adresse2] varchar(30) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [NivEtA] int NOT NULL," & vbNewLine &
                            "  [Baisse] int NOT NULL," & vbNewLine &
                            "  [MG12] decimal(7, 1) NOT NULL," & vbNewLine &
                            "  [MP12] decimal(7, 1) NOT NULL," & vbNewLine &
                            "  [CeKgLa] int NULL," & vbNewLine &
                            "  [Cell12] int NULL," & vbNewLine &
                            "  [Civili] varchar(4) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [CoutCompl] decimal(8, 3) NULL," & vbNewLine &
                            "  [PrixMoyConc] decimal(8, 3) NULL," & vbNewLine &
                            "  [CoefTraiteAT] varchar(255) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [TotCompl] int NULL," & vbNewLine &
                            "  [Commune] varchar(30) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [CoProd] int NULL," & vbNewLine &
                            "  [CPostal] varchar(5) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [DaCtle] datetime NOT NULL," & vbNewLine &
                            "  [EuroKgLa] int NULL," & vbNewLine &
                            "  [GrouAli] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [GrouProd] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [LaitAuton] decimal(4, 1) NULL," & vbNewLine &
                            "  [Lait12] decimal(7, 1) NOT NULL," & vbNewLine &
                            "  [LaitTot] decimal(5, 1) NOT NULL," & vbNewLine &
                            "  [LPUFCO] decimal(5, 1) NULL," & vbNewLine &
                            "  [LPUFFG] decimal(5, 1) NULL," & vbNewLine &
                            "  [LaitVT] decimal(3, 1) NOT NULL," & vbNewLine &
                            "  [CellMoyMu] int NULL," & vbNewLine &
                            "  [CellMoyPri] int NULL," & vbNewLine &
                            "  [CellMoyT] int NOT NULL," & vbNewLine &
                            "  [RgMoyLac] decimal(2, 1) NOT NULL," & vbNewLine &
                            "  [MMC] decimal(3, 1) NOT NULL," & vbNewLine &
                            "  [MSU12] decimal(5, 1) NOT NULL," & vbNewLine &
                            "  [NB300T] int NOT NULL," & vbNewLine &
                            "  [NB800T] int NOT NULL," & vbNewLine &
                            "  [NB300M] int NULL," & vbNewLine &
                            "  [NB380M] int NULL," & vbNewLine &
                            "  [NB800M] int NULL," & vbNewLine &
                            "  [NB300P] int NULL," & vbNewLine &
                            "  [NB380P] int NULL," & vbNewLine &
                            "  [NB800P] int NULL," & vbNewLine &
                            "  [NbL1C1Vel] int NOT NULL," & vbNewLine &
                            "  [NbLXC1Vel] int NOT NULL," & vbNewLine &
                            "  [NbC1Vel] int NULL," & vbNewLine &
                            "  [NbVTMu] int NULL," & vbNewLine &
                            "  [NbNC] int NULL," & vbNewLine &
                            "  [NbTaries] int NULL," & vbNewLine &
                            "  [NbVP] int NOT NULL," & vbNewLine &
                            "  [NbVT] int NOT NULL," & vbNewLine &
                            "  [NiVePri] decimal(3, 1) NOT NULL," & vbNewLine &
                            "  [NiVeMu] decimal(3, 1) NOT NULL," & vbNewLine &
                            "  [NomPre] varchar(30) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [UL] char(13) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [NumMicro] varchar(3) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [Origine] varchar(1) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [PC300T] decimal(5, 2) NOT NULL," & vbNewLine &
                            "  [PC800T] decimal(5, 2) NOT NULL," & vbNewLine &
                            "  [PCLI80] decimal(5, 2) NULL," & vbNewLine &
                            "  [PCL1] decimal(5, 2) NULL," & vbNewLine &
                            "  [PrixLait] decimal(8, 3) NOT NULL," & vbNewLine &
                            "  [ProdLaHCon] decimal(4, 1) NULL," & vbNewLine &
                            "  [RaceDom] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [RappTrait] decimal(3, 2) NULL," & vbNewLine &
                            "  [SectCL] varchar(3) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [TotLaiPri] decimal(8, 2) NULL," & vbNewLine &
                            "  [Uree] decimal(5, 2) NULL," & vbNewLine &
                            "  [TB12] decimal(4, 2) NOT NULL," & vbNewLine &
                            "  [TBmoy] decimal(3, 1) NOT NULL," & vbNewLine &
                            "  [TBmoyVelPri] decimal(4, 2) NULL," & vbNewLine &
                            "  [CellPriVel] decimal(4, 2) NULL," & vbNewLine &
                            "  [DaCes] datetime NULL," & vbNewLine &
                            "  [DaCrea] datetime NOT NULL," & vbNewLine &
                            "  [TotDurLact] int NULL," & vbNewLine &
                            "  [TP12] decimal(4, 2) NOT NULL," & vbNewLine &
                            "  [TPmoy] decimal(3, 1) NOT NULL," & vbNewLine &
                            "  [TPmoyVelPri] decimal(4, 2) NULL," & vbNewLine &
                            "  [PerTraite] varchar(255) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [ValEnergFour] decimal(5, 1) NULL," & vbNewLine &
                            "  [ZoneCL] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [EdiReflet] int NULL," & vbNewLine &
                            "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [Departement] char(2) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  CONSTRAINT [CL_REFLET_D_pk] PRIMARY KEY CLUSTERED ([UL], [DaCtle])" & vbNewLine &
                            ")" & vbNewLine &
                            "ON [BELTEREX]")

            ' Cheptel is derived from UL on insert, and this index covers lookups by Cheptel on
            ' CL_REFLET_D.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [CL_REFLET_D_idx] ON [belterex].[CL_REFLET_D]" & vbNewLine &
                            "  ([Cheptel])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")

            ' Departement is derived from UL on insert, and this index covers filtering
            ' CL_REFLET_D by department.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [CL_REFLET_D_idx1] ON [belterex].[CL_REFLET_D]" & vbNewLine &
                            "  ([Departement])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")

            ' This definition mirrors CL_REFLET_D column for column. A column added or changed
            ' here has to be changed there too, or the UNION in V_CL_REFLETS stops lining up.
            EnqueueWithInfo("CREATE TABLE [belterex].[CL_REFLET_H] (" & vbNewLine &
                            "  [Adresse] varchar(30) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [Adresse2] varchar(30) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [NivEtA] int NOT NULL," & vbNewLine &
                            "  [Baisse] int NOT NULL," & vbNewLine &
                            "  [MG12] decimal(7, 1) NOT NULL," & vbNewLine &
                            "  [MP12] decimal(7, 1) NOT NULL," & vbNewLine &
                            "  [CeKgLa] int NULL," & vbNewLine &
                            "  [Cell12] int NULL," & vbNewLine &
                            "  [Civili] varchar(4) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [CoutCompl] decimal(8, 3) NULL," & vbNewLine &
                            "  [PrixMoyConc] decimal(8, 3) NULL," & vbNewLine &
                            "  [CoefTraiteAT] varchar(255) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [TotCompl] int NULL," & vbNewLine &
                            "  [Commune] varchar(30) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [CoProd] int NULL," & vbNewLine &
                            "  [CPostal] varchar(5) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [DaCtle] datetime NOT NULL," & vbNewLine &
                            "  [EuroKgLa] int NULL," & vbNewLine &
                            "  [GrouAli] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [GrouProd] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [LaitAuton] decimal(4, 1) NULL," & vbNewLine &
                            "  [Lait12] decimal(7, 1) NOT NULL," & vbNewLine &
                            "  [LaitTot] decimal(5, 1) NOT NULL," & vbNewLine &
                            "  [LPUFCO] decimal(5, 1) NULL," & vbNewLine &
                            "  [LPUFFG] decimal(5, 1) NULL," & vbNewLine &
                            "  [LaitVT] decimal(3, 1) NOT NULL," & vbNewLine &
                            "  [CellMoyMu] int NULL," & vbNewLine &
                            "  [CellMoyPri] int NULL," & vbNewLine &
                            "  [CellMoyT] int NOT NULL," & vbNewLine &
                            "  [RgMoyLac] decimal(2, 1) NOT NULL," & vbNewLine &
                            "  [MMC] decimal(3, 1) NOT NULL," & vbNewLine &
                            "  [MSU12] decimal(5, 1) NOT NULL," & vbNewLine &
                            "  [NB300T] int NOT NULL," & vbNewLine &
                            "  [NB800T] int NOT NULL," & vbNewLine &
                            "  [NB300M] int NULL," & vbNewLine &
                            "  [NB380M] int NULL," & vbNewLine &
                            "  [NB800M] int NULL," & vbNewLine &
                            "  [NB300P] int NULL," & vbNewLine &
                            "  [NB380P] int NULL," & vbNewLine &
                            "  [NB800P] int NULL," & vbNewLine &
                            "  [NbL1C1Vel] int NOT NULL," & vbNewLine &
                            "  [NbLXC1Vel] int NOT NULL," & vbNewLine &
                            "  [NbC1Vel] int NULL," & vbNewLine &
                            "  [NbVTMu] int NULL," & vbNewLine &
                            "  [NbNC] int NULL," & vbNewLine &
                            "  [NbTaries] int NULL," & vbNewLine &
                            "  [NbVP] int NOT NULL," & vbNewLine &
                            "  [NbVT] int NOT NULL," & vbNewLine &
                            "  [NiVePri] decimal(3, 1) NOT NULL," & vbNewLine &
                            "  [NiVeMu] decimal(3, 1) NOT NULL," & vbNewLine &
                            "  [NomPre] varchar(30) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [UL] char(13) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [NumMicro] varchar(3) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [Origine] varchar(1) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [PC300T] decimal(5, 2) NOT NULL," & vbNewLine &
                            "  [PC800T] decimal(5, 2) NOT NULL," & vbNewLine &
                            "  [PCLI80] decimal(5, 2) NULL," & vbNewLine &
                            "  [PCL1] decimal(5, 2) NULL," & vbNewLine &
                            "  [PrixLait] decimal(8, 3) NOT NULL," & vbNewLine &
                            "  [ProdLaHCon] decimal(4, 1) NULL," & vbNewLine &
                            "  [RaceDom] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [RappTrait] decimal(3, 2) NULL," & vbNewLine &
                            "  [SectCL] varchar(3) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [TotLaiPri] decimal(8, 2) NULL," & vbNewLine &
                            "  [Uree] decimal(5, 2) NULL," & vbNewLine &
                            "  [TB12] decimal(4, 2) NOT NULL," & vbNewLine &
                            "  [TBmoy] decimal(3, 1) NOT NULL," & vbNewLine &
                            "  [TBmoyVelPri] decimal(4, 2) NULL," & vbNewLine &
                            "  [CellPriVel] decimal(4, 2) NULL," & vbNewLine &
                            "  [DaCes] datetime NULL," & vbNewLine &
                            "  [DaCrea] datetime NOT NULL," & vbNewLine &
                            "  [TotDurLact] int NULL," & vbNewLine &
                            "  [TP12] decimal(4, 2) NOT NULL," & vbNewLine &
                            "  [TPmoy] decimal(3, 1) NOT NULL," & vbNewLine &
                            "  [TPmoyVelPri] decimal(4, 2) NULL," & vbNewLine &
                            "  [PerTraite] varchar(255) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [ValEnergFour] decimal(5, 1) NULL," & vbNewLine &
                            "  [ZoneCL] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [EdiReflet] int NULL," & vbNewLine &
                            "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [Departement] char(2) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  CONSTRAINT [CL_REFLET_H_pk] PRIMARY KEY CLUSTERED ([UL], [DaCtle])" & vbNewLine &
                            ")" & vbNewLine &
                            "ON [BELTEREX]")

            ' This is the same index as on CL_REFLET_D. Both tables are indexed alike so that both
            ' halves of V_CL_REFLETS can be filtered the same way.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [CL_REFLET_H_idx] ON [belterex].[CL_REFLET_H]" & vbNewLine &
                            "  ([Cheptel])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")

            ' This mirrors CL_REFLET_D_idx1 for the H table.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [CL_REFLET_H_idx1] ON [belterex].[CL_REFLET_H]" & vbNewLine &
                            "  ([Departement])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")

            ' UNION, unlike UNION ALL, removes rows that are identical in every column, both
            ' within a table and between D and H. Two rows with the same UL and DaCtle that differ
            ' in any other column both come through, so (UL, DaCtle) is not unique in this view.
            ' UNION matches columns by position. A column added to either table has to be added to
            ' both SELECT lists at the same place. SCHEMABINDING also requires the explicit column
            ' lists and the two-part table names used here.
            EnqueueWithInfo("CREATE VIEW belterex.V_CL_REFLETS" & vbNewLine &
                            "WITH SCHEMABINDING" & vbNewLine &
                            "AS" & vbNewLine &
                            "  SELECT Adresse," & vbNewLine &
                            "         Adresse2," & vbNewLine &
                            "         NivEtA," & vbNewLine &
                            "         Baisse," & vbNewLine &
                            "         MG12," & vbNewLine &
                            "         MP12," & vbNewLine &
                            "         CeKgLa," & vbNewLine &
                            "         Cell12," & vbNewLine &
                            "         Civili," & vbNewLine &
                            "         CoutCompl," & vbNewLine &
                            "         PrixMoyConc," & vbNewLine &
                            "         CoefTraiteAT," & vbNewLine &
                            "         TotCompl," & vbNewLine &
                            "         Commune," & vbNewLine &
                            "         CoProd," & vbNewLine &
                            "         CPostal," & vbNewLine &
                            "         DaCtle," & vbNewLine &
                            "         EuroKgLa," & vbNewLine &
                            "         GrouAli," & vbNewLine &
                            "         GrouProd," & vbNewLine &
                            "         LaitAuton," & vbNewLine &
                            "         Lait12," & vbNewLine &
                            "         LaitTot," & vbNewLine &
                            "         LPUFCO," & vbNewLine &
                            "         LPUFFG," & vbNewLine &
                            "         LaitVT," & vbNewLine &
                            "         CellMoyMu," & vbNewLine &
                            "         CellMoyPri," & vbNewLine &
                            "         CellMoyT," & vbNewLine &
                            "         RgMoyLac," & vbNewLine &
                            "         MMC," & vbNewLine &
                            "         MSU12," & vbNewLine &
                            "         NB300T," & vbNewLine &
                            "         NB800T," & vbNewLine &
                            "         NB300M," & vbNewLine &
                            "         NB380M," & vbNewLine &
                            "         NB800M," & vbNewLine &
                            "         NB300P," & vbNewLine &
                            "         NB380P," & vbNewLine &
                            "         NB800P," & vbNewLine &
                            "         NbL1C1Vel," & vbNewLine &
                            "         NbLXC1Vel," & vbNewLine &
                            "         NbC1Vel," & vbNewLine &
                            "         NbVTMu," & vbNewLine &
                            "         NbNC," & vbNewLine &
                            "         NbTaries," & vbNewLine &
                            "         NbVP," & vbNewLine &
                            "         NbVT," & vbNewLine &
                            "         NiVePri," & vbNewLine &
                            "         NiVeMu," & vbNewLine &
                            "         NomPre," & vbNewLine &
                            "         UL," & vbNewLine &
                            "         NumMicro," & vbNewLine &
                            "         Origine," & vbNewLine &
                            "         PC300T," & vbNewLine &
                            "         PC800T," & vbNewLine &
                            "         PCLI80," & vbNewLine &
                            "         PCL1," & vbNewLine &
                            "         PrixLait," & vbNewLine &
                            "         ProdLaHCon," & vbNewLine &
                            "         RaceDom," & vbNewLine &
                            "         RappTrait," & vbNewLine &
                            "         SectCL," & vbNewLine &
                            "         TotLaiPri," & vbNewLine &
                            "         Uree," & vbNewLine &
                            "         TB12," & vbNewLine &
                            "         TBmoy," & vbNewLine &
                            "         TBmoyVelPri," & vbNewLine &
                            "         CellPriVel," & vbNewLine &
                            "         DaCes," & vbNewLine &
                            "         DaCrea," & vbNewLine &
                            "         TotDurLact," & vbNewLine &
                            "         TP12," & vbNewLine &
                            "         TPmoy," & vbNewLine &
                            "         TPmoyVelPri," & vbNewLine &
                            "         PerTraite," & vbNewLine &
                            "         ValEnergFour," & vbNewLine &
                            "         ZoneCL," & vbNewLine &
                            "         EdiReflet," & vbNewLine &
                            "         Cheptel," & vbNewLine &
                            "         Departement" & vbNewLine &
                            "  FROM belterex.CL_REFLET_D" & vbNewLine &
                            "  UNION" & vbNewLine &
                            "  SELECT Adresse," & vbNewLine &
                            "         Adresse2," & vbNewLine &
                            "         NivEtA," & vbNewLine &
                            "         Baisse," & vbNewLine &
                            "         MG12," & vbNewLine &
                            "         MP12," & vbNewLine &
                            "         CeKgLa," & vbNewLine &
                            "         Cell12," & vbNewLine &
                            "         Civili," & vbNewLine &
                            "         CoutCompl," & vbNewLine &
                            "         PrixMoyConc," & vbNewLine &
                            "         CoefTraiteAT," & vbNewLine &
                            "         TotCompl," & vbNewLine &
                            "         Commune," & vbNewLine &
                            "         CoProd," & vbNewLine &
                            "         CPostal," & vbNewLine &
                            "         DaCtle," & vbNewLine &
                            "         EuroKgLa," & vbNewLine &
                            "         GrouAli," & vbNewLine &
                            "         GrouProd," & vbNewLine &
                            "         LaitAuton," & vbNewLine &
                            "         Lait12," & vbNewLine &
                            "         LaitTot," & vbNewLine &
                            "         LPUFCO," & vbNewLine &
                            "         LPUFFG," & vbNewLine &
                            "         LaitVT," & vbNewLine &
                            "         CellMoyMu," & vbNewLine &
                            "         CellMoyPri," & vbNewLine &
                            "         CellMoyT," & vbNewLine &
                            "         RgMoyLac," & vbNewLine &
                            "         MMC," & vbNewLine &
                            "         MSU12," & vbNewLine &
                            "         NB300T," & vbNewLine &
                            "         NB800T," & vbNewLine &
                            "         NB300M," & vbNewLine &
                            "         NB380M," & vbNewLine &
                            "         NB800M," & vbNewLine &
                            "         NB300P," & vbNewLine &
                            "         NB380P," & vbNewLine &
                            "         NB800P," & vbNewLine &
                            "         NbL1C1Vel," & vbNewLine &
                            "         NbLXC1Vel," & vbNewLine &
                            "         NbC1Vel," & vbNewLine &
                            "         NbVTMu," & vbNewLine &
                            "         NbNC," & vbNewLine &
                            "         NbTaries," & vbNewLine &
                            "         NbVP," & vbNewLine &
                            "         NbVT," & vbNewLine &
                            "         NiVePri," & vbNewLine &
                            "         NiVeMu," & vbNewLine &
                            "         NomPre," & vbNewLine &
                            "         UL," & vbNewLine &
                            "         NumMicro," & vbNewLine &
                            "         Origine," & vbNewLine &
                            "         PC300T," & vbNewLine &
                            "         PC800T," & vbNewLine &
                            "         PCLI80," & vbNewLine &
                            "         PCL1," & vbNewLine &
                            "         PrixLait," & vbNewLine &
                            "         ProdLaHCon," & vbNewLine &
                            "         RaceDom," & vbNewLine &
                            "         RappTrait," & vbNewLine &
                            "         SectCL," & vbNewLine &
                            "         TotLaiPri," & vbNewLine &
                            "         Uree," & vbNewLine &
                            "         TB12," & vbNewLine &
                            "         TBmoy," & vbNewLine &
                            "         TBmoyVelPri," & vbNewLine &
                            "         CellPriVel," & vbNewLine &
                            "         DaCes," & vbNewLine &
                            "         DaCrea," & vbNewLine &
                            "         TotDurLact," & vbNewLine &
                            "         TP12," & vbNewLine &
                            "         TPmoy," & vbNewLine &
                            "         TPmoyVelPri," & vbNewLine &
                            "         PerTraite," & vbNewLine &
                            "         ValEnergFour," & vbNewLine &
                            "         ZoneCL," & vbNewLine &
                            "         EdiReflet," & vbNewLine &
                            "         Cheptel," & vbNewLine &
                            "         Departement" & vbNewLine &
                            "  FROM belterex.CL_REFLET_H")

            ' This inserts one row into CL_REFLET_D, with Cheptel taken from the first 8 and
            ' Departement from the first 2 characters of @UL. Note that these two come last here,
            ' in the reverse order of the CL_UL procedure, but they match the column list. @UL is
            ' char(13), so a shorter code is padded with spaces before it is stored and cut. There
            ' is no duplicate check: a second row with the same UL and DaCtle raises a primary key
            ' error. DaCtle, DaCes and DaCrea are read with style 102.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_REFLET_D" & vbNewLine &
                            "       @Adresse varchar(30)," & vbNewLine &
                            "       @Adresse2 varchar(30)," & vbNewLine &
                            "       @NivEtA int," & vbNewLine &
                            "       @Baisse int," & vbNewLine &
                            "       @MG12 decimal(7, 1)," & vbNewLine &
                            "       @MP12 decimal(7, 1)," & vbNewLine &
                            "       @CeKgLa int," & vbNewLine &
                            "       @Cell12 int," & vbNewLine &
                            "       @Civili varchar(4)," & vbNewLine &
                            "       @CoutCompl decimal(8, 3)," & vbNewLine &
                            "       @PrixMoyConc decimal(8, 3)," & vbNewLine &
                            "       @CoefTraiteAT varchar(255)," & vbNewLine &
                            "       @TotCompl int," & vbNewLine &
                            "       @Commune varchar(30)," & vbNewLine &
                            "       @CoProd int," & vbNewLine &
                            "       @CPostal varchar(5)," & vbNewLine &
                            "       @DaCtle varchar(10)," & vbNewLine &
                            "       @EuroKgLa int," & vbNewLine &
                            "       @GrouAli varchar(2)," & vbNewLine &
                            "       @GrouProd varchar(2)," & vbNewLine &
                            "       @LaitAuton decimal(4, 1)," & vbNewLine &
                            "       @Lait12 decimal(7, 1)," & vbNewLine &
                            "       @LaitTot decimal(5, 1)," & vbNewLine &
                            "       @LPUFCO decimal(5, 1)," & vbNewLine &
                            "       @LPUFFG decimal(5, 1)," & vbNewLine &
                            "       @LaitVT decimal(3, 1)," & vbNewLine &
                            "       @CellMoyMu int," & vbNewLine &
                            "       @CellMoyPri int," & vbNewLine &
                            "       @CellMoyT int," & vbNewLine &
                            "       @RgMoyLac decimal(2, 1)," & vbNewLine &
                            "       @MMC decimal(3, 1)," & vbNewLine &
                            "       @MSU12 decimal(5, 1)," & vbNewLine &
                            "       @NB300T int," & vbNewLine &
                            "       @NB800T int," & vbNewLine &
                            "       @NB300M int," & vbNewLine &
                            "       @NB380M int," & vbNewLine &
                            "       @NB800M int," & vbNewLine &
                            "       @NB300P int," & vbNewLine &
                            "       @NB380P int," & vbNewLine &
                            "       @NB800P int," & vbNewLine &
                            "       @NbL1C1Vel int," & vbNewLine &
                            "       @NbLXC1Vel int," & vbNewLine &
                            "       @NbC1Vel int," & vbNewLine &
                            "       @NbVTMu int," & vbNewLine &
                            "       @NbNC int," & vbNewLine &
                            "       @NbTaries int," & vbNewLine &
                            "       @NbVP int," & vbNewLine &
                            "       @NbVT int," & vbNewLine &
                            "       @NiVePri decimal(3, 1)," & vbNewLine &
                            "       @NiVeMu decimal(3, 1)," & vbNewLine &
                            "       @NomPre varchar(30)," & vbNewLine &
                            "       @UL char(13)," & vbNewLine &
                            "       @NumMicro varchar(3)," & vbNewLine &
                            "       @Origine varchar(1)," & vbNewLine &
                            "       @PC300T decimal(5, 2)," & vbNewLine &
                            "       @PC800T decimal(5, 2)," & vbNewLine &
                            "       @PCLI80 decimal(5, 2)," & vbNewLine &
                            "       @PCL1 decimal(5, 2)," & vbNewLine &
                            "       @PrixLait decimal(8, 3)," & vbNewLine &
                            "       @ProdLaHCon decimal(4, 1)," & vbNewLine &
                            "       @RaceDom varchar(2)," & vbNewLine &
                            "       @RappTrait decimal(3, 2)," & vbNewLine &
                            "       @SectCL varchar(3)," & vbNewLine &
                            "       @TotLaiPri decimal(8, 2)," & vbNewLine &
                            "       @Uree decimal(5, 2)," & vbNewLine &
                            "       @TB12 decimal(4, 2)," & vbNewLine &
                            "       @TBmoy decimal(3, 1)," & vbNewLine &
                            "       @TBmoyVelPri decimal(4, 2)," & vbNewLine &
                            "       @CellPriVel decimal(4, 2)," & vbNewLine &
                            "       @DaCes varchar(10)," & vbNewLine &
                            "       @DaCrea varchar(10)," & vbNewLine &
                            "       @TotDurLact int," & vbNewLine &
                            "       @TP12 decimal(4, 2)," & vbNewLine &
                            "       @TPmoy decimal(3, 1)," & vbNewLine &
                            "       @TPmoyVelPri decimal(4, 2)," & vbNewLine &
                            "       @PerTraite varchar(255)," & vbNewLine &
                            "       @ValEnergFour decimal(5, 1)," & vbNewLine &
                            "       @ZoneCL varchar(2)," & vbNewLine &
                            "       @EdiReflet int" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "     INSERT INTO belterex.CL_REFLET_D" & vbNewLine &
                            "           (Adresse," & vbNewLine &
                            "            Adresse2," & vbNewLine &
                            "            NivEtA," & vbNewLine &
                            "            Baisse," & vbNewLine &
                            "            MG12," & vbNewLine &
                            "            MP12," & vbNewLine &
                            "            CeKgLa," & vbNewLine &
                            "            Cell12," & vbNewLine &
                            "            Civili," & vbNewLine &
                            "            CoutCompl," & vbNewLine &
                            "            PrixMoyConc," & vbNewLine &
                            "            CoefTraiteAT," & vbNewLine &
                            "            TotCompl," & vbNewLine &
                            "            Commune," & vbNewLine &
                            "            CoProd," & vbNewLine &
                            "            CPostal," & vbNewLine &
                            "            DaCtle," & vbNewLine &
                            "            EuroKgLa," & vbNewLine &
                            "            GrouAli," & vbNewLine &
                            "            GrouProd," & vbNewLine &
                            "            LaitAuton," & vbNewLine &
                            "            Lait12," & vbNewLine &
                            "            LaitTot," & vbNewLine &
                            "            LPUFCO," & vbNewLine &
                            "            LPUFFG," & vbNewLine &
                            "            LaitVT," & vbNewLine &
                            "            CellMoyMu," & vbNewLine &
                            "            CellMoyPri," & vbNewLine &
                            "            CellMoyT," & vbNewLine &
                            "            RgMoyLac," & vbNewLine &
                            "            MMC," & vbNewLine &
                            "            MSU12," & vbNewLine &
                            "            NB300T," & vbNewLine &
                            "            NB800T," & vbNewLine &
                            "            NB300M," & vbNewLine &
                            "            NB380M," & vbNewLine &
                            "            NB800M," & vbNewLine &
                            "            NB300P," & vbNewLine &
                            "            NB380P," & vbNewLine &
                            "            NB800P," & vbNewLine &
                            "            NbL1C1Vel," & vbNewLine &
                            "            NbLXC1Vel," & vbNewLine &
                            "            NbC1Vel," & vbNewLine &
                            "            NbVTMu," & vbNewLine &
                            "            NbNC," & vbNewLine &
                            "            NbTaries," & vbNewLine &
                            "            NbVP," & vbNewLine &
                            "            NbVT," & vbNewLine &
                            "            NiVePri," & vbNewLine &
                            "            NiVeMu," & vbNewLine &
                            "            NomPre," & vbNewLine &
                            "            UL," & vbNewLine &
                            "            NumMicro," & vbNewLine &
                            "            Origine," & vbNewLine &
                            "            PC300T," & vbNewLine &
                            "            PC800T," & vbNewLine &
                            "            PCLI80," & vbNewLine &
                            "            PCL1," & vbNewLine &
                            "            PrixLait," & vbNewLine &
                            "            ProdLaHCon," & vbNewLine &
                            "            RaceDom," & vbNewLine &
                            "            RappTrait," & vbNewLine &
                            "            SectCL," & vbNewLine &
                            "            TotLaiPri," & vbNewLine &
                            "            Uree," & vbNewLine &
                            "            TB12," & vbNewLine &
                            "            TBmoy," & vbNewLine &
                            "            TBmoyVelPri," & vbNewLine &
                            "            CellPriVel," & vbNewLine &
                            "            DaCes," & vbNewLine &
                            "            DaCrea," & vbNewLine &
                            "            TotDurLact," & vbNewLine &
                            "            TP12," & vbNewLine &
                            "            TPmoy," & vbNewLine &
                            "            TPmoyVelPri," & vbNewLine &
                            "            PerTraite," & vbNewLine &
                            "            ValEnergFour," & vbNewLine &
                            "            ZoneCL," & vbNewLine &
                            "            EdiReflet," & vbNewLine &
                            "            Cheptel," & vbNewLine &
                            "            Departement)" & vbNewLine &
                            "     VALUES" & vbNewLine &
                            "           (@Adresse," & vbNewLine &
                            "            @Adresse2," & vbNewLine &
                            "            @NivEtA," & vbNewLine &
                            "            @Baisse," & vbNewLine &
                            "            @MG12," & vbNewLine &
                            "            @MP12," & vbNewLine &
                            "            @CeKgLa," & vbNewLine &
                            "            @Cell12," & vbNewLine &
                            "            @Civili," & vbNewLine &
                            "            @CoutCompl," & vbNewLine &
                            "            @PrixMoyConc," & vbNewLine &
                            "            @CoefTraiteAT," & vbNewLine &
                            "            @TotCompl," & vbNewLine &
                            "            @Commune," & vbNewLine &
                            "            @CoProd," & vbNewLine &
                            "            @CPostal," & vbNewLine &
                            "            CONVERT(datetime, @DaCtle, 102)," & vbNewLine &
                            "            @EuroKgLa," & vbNewLine &
                            "            @GrouAli," & vbNewLine &
                            "            @GrouProd," & vbNewLine &
                            "            @LaitAuton," & vbNewLine &
                            "            @Lait12," & vbNewLine &
                            "            @LaitTot," & vbNewLine &
                            "            @LPUFCO," & vbNewLine &
                            "            @LPUFFG," & vbNewLine &
                            "            @LaitVT," & vbNewLine &
                            "            @CellMoyMu," & vbNewLine &
                            "            @CellMoyPri," & vbNewLine &
                            "            @CellMoyT," & vbNewLine &
                            "            @RgMoyLac," & vbNewLine &
                            "            @MMC," & vbNewLine &
                            "            @MSU12," & vbNewLine &
                            "            @NB300T," & vbNewLine &
                            "            @NB800T," & vbNewLine &
                            "            @NB300M," & vbNewLine &
                            "            @NB380M," & vbNewLine &
                            "            @NB800M," & vbNewLine &
                            "            @NB300P," & vbNewLine &
                            "            @NB380P," & vbNewLine &
                            "            @NB800P," & vbNewLine &
                            "            @NbL1C1Vel," & vbNewLine &
                            "            @NbLXC1Vel," & vbNewLine &
                            "            @NbC1Vel," & vbNewLine &
                            "            @NbVTMu," & vbNewLine &
                            "            @NbNC," & vbNewLine &
                            "            @NbTaries," & vbNewLine &
                            "            @NbVP," & vbNewLine &
                            "            @NbVT," & vbNewLine &
                            "            @NiVePri," & vbNewLine &
                            "            @NiVeMu," & vbNewLine &
                            "            @NomPre," & vbNewLine &
                            "            @UL," & vbNewLine &
                            "            @NumMicro," & vbNewLine &
                            "            @Origine," & vbNewLine &
                            "            @PC300T," & vbNewLine &
                            "            @PC800T," & vbNewLine &
                            "            @PCLI80," & vbNewLine &
                            "            @PCL1," & vbNewLine &
                            "            @PrixLait," & vbNewLine &
                            "            @ProdLaHCon," & vbNewLine &
                            "            @RaceDom," & vbNewLine &
                            "            @RappTrait," & vbNewLine &
                            "            @SectCL," & vbNewLine &
                            "            @TotLaiPri," & vbNewLine &
                            "            @Uree," & vbNewLine &
                            "            @TB12," & vbNewLine &
                            "            @TBmoy," & vbNewLine &
                            "            @TBmoyVelPri," & vbNewLine &
                            "            @CellPriVel," & vbNewLine &
                            "            CONVERT(datetime, @DaCes, 102)," & vbNewLine &
                            "            CONVERT(datetime, @DaCrea, 102)," & vbNewLine &
                            "            @TotDurLact," & vbNewLine &
                            "            @TP12," & vbNewLine &
                            "            @TPmoy," & vbNewLine &
                            "            @TPmoyVelPri," & vbNewLine &
                            "            @PerTraite," & vbNewLine &
                            "            @ValEnergFour," & vbNewLine &
                            "            @ZoneCL," & vbNewLine &
                            "            @EdiReflet," & vbNewLine &
                            "            LEFT(@UL, 8)," & vbNewLine &
                            "            LEFT(@UL, 2))" & vbNewLine &
                            vbNewLine &
                            "END")

            ' This is the same as the CL_REFLET_D procedure except for the target table. A change
            ' to either must be mirrored in the other, and in both table definitions and both
            ' halves of V_CL_REFLETS.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_REFLET_H" & vbNewLine &
                            "       @Adresse varchar(30)," & vbNewLine &
                            "       @Adresse2 varchar(30)," & vbNewLine &
                            "       @NivEtA int," & vbNewLine &
                            "       @Baisse int," & vbNewLine &
                            "       @MG12 decimal(7, 1)," & vbNewLine &
                            "       @MP12 decimal(7, 1)," & vbNewLine &
                            "       @CeKgLa int," & vbNewLine &
                            "       @Cell12 int," & vbNewLine &
                            "       @Civili varchar(4)," & vbNewLine &
                            "       @CoutCompl decimal(8, 3)," & vbNewLine &
                            "       @PrixMoyConc decimal(8, 3)," & vbNewLine &
                            "       @CoefTraiteAT varchar(255)," & vbNewLine &
                            "       @TotCompl int," & vbNewLine &
                            "       @Commune varchar(30)," & vbNewLine &
                            "       @CoProd int," & vbNewLine &
                            "       @CPostal varchar(5)," & vbNewLine &
                            "       @DaCtle varchar(10)," & vbNewLine &
                            "       @EuroKgLa int," & vbNewLine &
                            "       @GrouAli varchar(2)," & vbNewLine &
                            "       @GrouProd varchar(2)," & vbNewLine &
                            "       @LaitAuton decimal(4, 1)," & vbNewLine &
                            "       @Lait12 decimal(7, 1)," & vbNewLine &
                            "       @LaitTot decimal(5, 1)," & vbNewLine &
                            "       @LPUFCO decimal(5, 1)," & vbNewLine &
                            "       @LPUFFG decimal(5, 1)," & vbNewLine &
                            "       @LaitVT decimal(3, 1)," & vbNewLine &
                            "       @CellMoyMu int," & vbNewLine &
                            "       @CellMoyPri int," & vbNewLine &
                            "       @CellMoyT int," & vbNewLine &
                            "       @RgMoyLac decimal(2, 1)," & vbNewLine &
                            "       @MMC decimal(3, 1)," & vbNewLine &
                            "       @MSU12 decimal(5, 1)," & vbNewLine &
                            "       @NB300T int," & vbNewLine &
                            "       @NB800T int," & vbNewLine &
                            "       @NB300M int," & vbNewLine &
                            "       @NB380M int," & vbNewLine &
                            "       @NB800M int," & vbNewLine &
                            "       @NB300P int," & vbNewLine &
                            "       @NB380P int," & vbNewLine &
                            "       @NB800P int," & vbNewLine &
                            "       @NbL1C1Vel int," & vbNewLine &
                            "       @NbLXC1Vel int," & vbNewLine &
                            "       @NbC1Vel int," & vbNewLine &
                            "       @NbVTMu int," & vbNewLine &
                            "       @NbNC int," & vbNewLine &
                            "       @NbTaries int," & vbNewLine &
                            "       @NbVP int," & vbNewLine &
                            "       @NbVT int," & vbNewLine &
                            "       @NiVePri decimal(3, 1)," & vbNewLine &
                            "       @NiVeMu decimal(3, 1)," & vbNewLine &
                            "       @NomPre varchar(30)," & vbNewLine &
                            "       @UL char(13)," & vbNewLine &
                            "       @NumMicro varchar(3)," & vbNewLine &
                            "       @Origine varchar(1)," & vbNewLine &
                            "       @PC300T decimal(5, 2)," & vbNewLine &
                            "       @PC800T decimal(5, 2)," & vbNewLine &
                            "       @PCLI80 decimal(5, 2)," & vbNewLine &
                            "       @PCL1 decimal(5, 2)," & vbNewLine &
                            "       @PrixLait decimal(8, 3)," & vbNewLine &
                            "       @ProdLaHCon decimal(4, 1)," & vbNewLine &
                            "       @RaceDom varchar(2)," & vbNewLine &
                            "       @RappTrait decimal(3, 2)," & vbNewLine &
                            "       @SectCL varchar(3)," & vbNewLine &
                            "       @TotLaiPri decimal(8, 2)," & vbNewLine &
                            "       @Uree decimal(5, 2)," & vbNewLine &
                            "       @TB12 decimal(4, 2)," & vbNewLine &
                            "       @TBmoy decimal(3, 1)," & vbNewLine &
                            "       @TBmoyVelPri decimal(4, 2)," & vbNewLine &
                            "       @CellPriVel decimal(4, 2)," & vbNewLine &
                            "       @DaCes varchar(10)," & vbNewLine &
                            "       @DaCrea varchar(10)," & vbNewLine &
                            "       @TotDurLact int," & vbNewLine &
                            "       @TP12 decimal(4, 2)," & vbNewLine &
                            "       @TPmoy decimal(3, 1)," & vbNewLine &
                            "       @TPmoyVelPri decimal(4, 2)," & vbNewLine &
                            "       @PerTraite varchar(255)," & vbNewLine &
                            "       @ValEnergFour decimal(5, 1)," & vbNewLine &
                            "       @ZoneCL varchar(2)," & vbNewLine &
                            "       @EdiReflet int" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "     INSERT INTO belterex.CL_REFLET_H" & vbNewLine &
                            "           (Adresse," & vbNewLine &
                            "            Adresse2," & vbNewLine &
                            "            NivEtA," & vbNewLine &
                            "            Baisse," & vbNewLine &
                            "            MG12," & vbNewLine &
                            "            MP12," & vbNewLine &
                            "            CeKgLa," & vbNewLine &
                            "            Cell12," & vbNewLine &
                            "            Civili," & vbNewLine &
                            "            CoutCompl," & vbNewLine &
                            "            PrixMoyConc," & vbNewLine &
                            "            CoefTraiteAT," & vbNewLine &
                            "            TotCompl," & vbNewLine &
                            "            Commune," & vbNewLine &
                            "            CoProd," & vbNewLine &
                            "            CPostal," & vbNewLine &
                            "            DaCtle," & vbNewLine &
                            "            EuroKgLa," & vbNewLine &
                            "            GrouAli," & vbNewLine &
                            "            GrouProd," & vbNewLine &
                            "            LaitAuton," & vbNewLine &
                            "            Lait12," & vbNewLine &
                            "            LaitTot," & vbNewLine &
                            "            LPUFCO," & vbNewLine &
                            "            LPUFFG," & vbNewLine &
                            "            LaitVT," & vbNewLine &
                            "            CellMoyMu," & vbNewLine &
                            "            CellMoyPri," & vbNewLine &
                            "            CellMoyT," & vbNewLine &
                            "            RgMoyLac," & vbNewLine &
                            "            MMC," & vbNewLine &
                            "            MSU12," & vbNewLine &
                            "            NB300T," & vbNewLine &
                            "            NB800T," & vbNewLine &
                            "            NB300M," & vbNewLine &
                            "            NB380M," & vbNewLine &
                            "            NB800M," & vbNewLine &
                            "            NB300P," & vbNewLine &
                            "            NB380P," & vbNewLine &
                            "            NB800P," & vbNewLine &
                            "            NbL1C1Vel," & vbNewLine &
                            "            NbLXC1Vel," & vbNewLine &
                            "            NbC1Vel," & vbNewLine &
                            "            NbVTMu," & vbNewLine &
                            "            NbNC," & vbNewLine &
                            "            NbTaries," & vbNewLine &
                            "            NbVP," & vbNewLine &
                            "            NbVT," & vbNewLine &
                            "            NiVePri," & vbNewLine &
                            "            NiVeMu," & vbNewLine &
                            "            NomPre," & vbNewLine &
                            "            UL," & vbNewLine &
                            "            NumMicro," & vbNewLine &
                            "            Origine," & vbNewLine &
                            "            PC300T," & vbNewLine &
                            "            PC800T," & vbNewLine &
                            "            PCLI80," & vbNewLine &
                            "            PCL1," & vbNewLine &
                            "            PrixLait," & vbNewLine &
                            "            ProdLaHCon," & vbNewLine &
                            "            RaceDom," & vbNewLine &
                            "            RappTrait," & vbNewLine &
                            "            SectCL," & vbNewLine &
                            "            TotLaiPri," & vbNewLine &
                            "            Uree," & vbNewLine &
                            "            TB12," & vbNewLine &
                            "            TBmoy," & vbNewLine &
                            "            TBmoyVelPri," & vbNewLine &
                            "            CellPriVel," & vbNewLine &
                            "            DaCes," & vbNewLine &
                            "            DaCrea," & vbNewLine &
                            "            TotDurLact," & vbNewLine &
                            "            TP12," & vbNewLine &
                            "            TPmoy," & vbNewLine &
                            "            TPmoyVelPri," & vbNewLine &
                            "            PerTraite," & vbNewLine &
                            "            ValEnergFour," & vbNewLine &
                            "            ZoneCL," & vbNewLine &
                            "            EdiReflet," & vbNewLine &
                            "            Cheptel," & vbNewLine &
                            "            Departement)" & vbNewLine &
                            "     VALUES" & vbNewLine &
                            "           (@Adresse," & vbNewLine &
                            "            @Adresse2," & vbNewLine &
                            "            @NivEtA," & vbNewLine &
                            "            @Baisse," & vbNewLine &
                            "            @MG12," & vbNewLine &
                            "            @MP12," & vbNewLine &
                            "            @CeKgLa," & vbNewLine &
                            "            @Cell12," & vbNewLine &
                            "            @Civili," & vbNewLine &
                            "            @CoutCompl," & vbNewLine &
                            "            @PrixMoyConc," & vbNewLine &
                            "            @CoefTraiteAT," & vbNewLine &
                            "            @TotCompl," & vbNewLine &
                            "            @Commune," & vbNewLine &
                            "            @CoProd," & vbNewLine &
                            "            @CPostal," & vbNewLine &
                            "            CONVERT(datetime, @DaCtle, 102)," & vbNewLine &
                            "            @EuroKgLa," & vbNewLine &
                            "            @GrouAli," & vbNewLine &
                            "            @GrouProd," & vbNewLine &
                            "            @LaitAuton," & vbNewLine &
                            "            @Lait12," & vbNewLine &
                            "            @LaitTot," & vbNewLine &
                            "            @LPUFCO," & vbNewLine &
                            "            @LPUFFG," & vbNewLine &
                            "            @LaitVT," & vbNewLine &
                            "            @CellMoyMu," & vbNewLine &
                            "            @CellMoyPri," & vbNewLine &
                            "            @CellMoyT," & vbNewLine &
                            "            @RgMoyLac," & vbNewLine &
                            "            @MMC," & vbNewLine &
                            "            @MSU12," & vbNewLine &
                            "            @NB300T," & vbNewLine &
                            "            @NB800T," & vbNewLine &
                            "            @NB300M," & vbNewLine &
                            "            @NB380M," & vbNewLine &
                            "            @NB800M," & vbNewLine &
                            "            @NB300P," & vbNewLine &
                            "            @NB380P," & vbNewLine &
                            "            @NB800P," & vbNewLine &
                            "            @NbL1C1Vel," & vbNewLine &
                            "            @NbLXC1Vel," & vbNewLine &
                            "            @NbC1Vel," & vbNewLine &
                            "            @NbVTMu," & vbNewLine &
                            "            @NbNC," & vbNewLine &
                            "            @NbTaries," & vbNewLine &
                            "            @NbVP," & vbNewLine &
                            "            @NbVT," & vbNewLine &
                            "            @NiVePri," & vbNewLine &
                            "            @NiVeMu," & vbNewLine &
                            "            @NomPre," & vbNewLine &
                            "            @UL," & vbNewLine &
                            "            @NumMicro," & vbNewLine &
                            "            @Origine," & vbNewLine &
                            "            @PC300T," & vbNewLine &
                            "            @PC800T," & vbNewLine &
                            "            @PCLI80," & vbNewLine &
                            "            @PCL1," & vbNewLine &
                            "            @PrixLait," & vbNewLine &
                            "            @ProdLaHCon," & vbNewLine &
                            "            @RaceDom," & vbNewLine &
                            "            @RappTrait," & vbNewLine &
                            "            @SectCL," & vbNewLine &
                            "            @TotLaiPri," & vbNewLine &
                            "            @Uree," & vbNewLine &
                            "            @TB12," & vbNewLine &
                            "            @TBmoy," & vbNewLine &
                            "            @TBmoyVelPri," & vbNewLine &
                            "            @CellPriVel," & vbNewLine &
                            "            CONVERT(datetime, @DaCes, 102)," & vbNewLine &
                            "            CONVERT(datetime, @DaCrea, 102)," & vbNewLine &
                            "            @TotDurLact," & vbNewLine &
                            "            @TP12," & vbNewLine &
                            "            @TPmoy," & vbNewLine &
                            "            @TPmoyVelPri," & vbNewLine &
                            "            @PerTraite," & vbNewLine &
                            "            @ValEnergFour," & vbNewLine &
                            "            @ZoneCL," & vbNewLine &
                            "            @EdiReflet," & vbNewLine &
                            "            LEFT(@UL, 8)," & vbNewLine &
                            "            LEFT(@UL, 2))" & vbNewLine &
                            vbNewLine &
                            "END")

            ' @Actif maps 'ACTIF' to 1 and 'NON ACTIF' to 0. Any other text, or NULL, leaves
            ' @bActif NULL, and that NULL is what gets inserted. Departement is the first two
            ' characters of @LibRegion, so "AB something" gives "AB". Only a NULL @LibRegion falls
            ' back to '??'. The insert has no existence check.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_AGTS" & vbNewLine &
                            "      @Actif varchar(9)," & vbNewLine &
                            "      @Adr1 varchar(30)," & vbNewLine &
                            "      @Adr2 varchar(30)," & vbNewLine &
                            "      @Autres varchar(20)," & vbNewLine &
                            "      @Civ varchar(4)," & vbNewLine &
                            "      @Commune varchar(30)," & vbNewLine &
                            "      @Copost varchar(5)," & vbNewLine &
                            "      @Email varchar(50)," & vbNewLine &
                            "      @Fax varchar(20)," & vbNewLine &
                            "      @Lacto int," & vbNewLine &
                            "      @Libsec varchar(30)," & vbNewLine &
                            "      @Nom varchar(30)," & vbNewLine &
                            "      @SectCL varchar(3)," & vbNewLine &
                            "      @Tel1 varchar(20)," & vbNewLine &
                            "      @Tel2 varchar(20)," & vbNewLine &
                            "      @Region varchar(3)," & vbNewLine &
                            "      @LibRegion varchar(35)" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "     DECLARE @bActif bit;" & vbNewLine &
                            vbNewLine &
                            "     IF (@Actif='ACTIF') SET @bActif=1;" & vbNewLine &
                            "     IF (@Actif='NON ACTIF') SET @bActif=0;" & vbNewLine &
                            vbNewLine &
                            "     DECLARE @Dept char(2);" & vbNewLine &
                            "     SELECT @Dept=LEFT(@LibRegion, 2);" & vbNewLine &
                            "     IF (@Dept IS NULL) SET @Dept='??';" & vbNewLine &
                            vbNewLine &
                            "     INSERT INTO belterex.CL_AGTS" & vbNewLine &
                            "           (Actif," & vbNewLine &
                            "            Adr1," & vbNewLine &
                            "            Adr2," & vbNewLine &
                            "            Autres," & vbNewLine &
                            "            Civ," & vbNewLine &
                            "            Commune," & vbNewLine &
                            "            Copost," & vbNewLine &
                            "            Email," & vbNewLine &
                            "            Fax," & vbNewLine &
                            "            Lacto," & vbNewLine &
                            "            Libsec," & vbNewLine &
                            "            Nom," & vbNewLine &
                            "            SectCL," & vbNewLine &
                            "            Tel1," & vbNewLine &
                            "            Tel2," & vbNewLine &
                            "            Departement," & vbNewLine &
                            "            Region," & vbNewLine &
                            "            LibRegion)" & vbNewLine &
                            "     VALUES" & vbNewLine &
                            "           (@bActif," & vbNewLine &
                            "            @Adr1," & vbNewLine &
                            "            @Adr2," & vbNewLine &
                            "            @Autres," & vbNewLine &
                            "            @Civ," & vbNewLine &
                            "            @Commune," & vbNewLine &
                            "            @Copost," & vbNewLine &
                            "            @Email," & vbNewLine &
                            "            @Fax," & vbNewLine &
                            "            @Lacto," & vbNewLine &
                            "            @Libsec," & vbNewLine &
                            "            @Nom," & vbNewLine &
                            "            @SectCL," & vbNewLine &
                            "            @Tel1," & vbNewLine &
                            "            @Tel2," & vbNewLine &
                            "            @Dept," & vbNewLine &
                            "            @Region," & vbNewLine &
                            "            @LibRegion);" & vbNewLine &
                            vbNewLine &
                            "END")

            ' EVTREPRO is dropped with all its rows. The four VS_EVT procedures and the truncate
            ' procedure are recreated afterwards against the new shape.
            EnqueueDropTable("belterex.EVTREPRO", True)
            ' EVTREPRO is created without TDCrea and without a key; both are added by the
            ' statements that follow while the table is still empty. Cheptel and PaysCheptel are
            ' nullable here, unlike in the other tables of this step.
            EnqueueWithInfo("CREATE TABLE [belterex].[EVTREPRO] (" & vbNewLine &
                            "  [RacTau] char(2) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [TDEven] datetime NOT NULL," & vbNewLine &
                            "  [TDFinSail] datetime NULL," & vbNewLine &
                            "  [NatSail] int NULL," & vbNewLine &
                            "  [NomTau] varchar(10) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [NomMer] varchar(10) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [TypeEven] char(2) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [NumBul] varchar(15) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [PaysCheptel] varchar(2) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [Cheptel] varchar(8) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [PaysMer] char(2) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [NumMer] varchar(12) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [PaysTau] char(2) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [NumTau] varchar(12) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [PaysBovin] char(2) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [Bovin] varchar(12) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [NuTraTau] varchar(5) COLLATE French_CI_AS NULL," & vbNewLine &
                            "  [RaceMer] char(2) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [TermeSup] datetime NOT NULL," & vbNewLine &
                            "  [TermeInf] datetime NOT NULL," & vbNewLine &
                            "  [Utilise] bit NOT NULL," & vbNewLine &
                            "  [IAPrem] bit NOT NULL," & vbNewLine &
                            "  [OrgSIG] char(4) COLLATE French_CI_AS NOT NULL" & vbNewLine &
                            ")" & vbNewLine &
                            "ON [BELTEREX]")

            ' TermeSup is created NOT NULL just above and relaxed here, so in the final table a
            ' NULL @TermeSup converts to NULL and is stored. TermeInf stays NOT NULL.
            Enqueue("ALTER TABLE belterex.EVTREPRO ALTER COLUMN TermeSup datetime NULL;")
            ' Adding a NOT NULL column with no default only works here because EVTREPRO was
            ' dropped and recreated a few statements earlier and is still empty. On a table that
            ' holds rows, SQL Server rejects this statement. It therefore has to stay ahead of
            ' anything that loads events.
            Enqueue("ALTER TABLE belterex.EVTREPRO ADD TDCrea datetime NOT NULL;")

            ' The primary key is added only after the column changes above. Its seven columns are
            ' exactly those that the sp_SPTBCH_VS_EVT* procedures count before inserting, so the
            ' key and those duplicate checks must change together. No IGNORE_DUP_KEY is given, so
            ' it stays OFF, and a duplicate insert raises an error instead of being skipped.
            Enqueue("ALTER TABLE [belterex].[EVTREPRO]" & vbNewLine &
                            "ADD CONSTRAINT [EVTREPRO_pk]" & vbNewLine &
                            "PRIMARY KEY CLUSTERED ([PaysBovin], [Bovin], [PaysMer], [NumMer], [PaysTau], [NumTau], [TDEven])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [BELTEREX]")

            ' TypeEven is NOT NULL and always set. The ME procedure forces it to 'ME', and the
            ' others store the value they receive.
            Enqueue("CREATE NONCLUSTERED INDEX [EVTREPRO_idx] ON [belterex].[EVTREPRO]" & vbNewLine &
                            "  ([TypeEven])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")

            ' The procedure is dropped and recreated rather than altered, so the CREATE works
            ' whether or not it existed before. Permissions granted on the old procedure go away
            ' with the drop. CREATE PROCEDURE has to be the first statement of its batch, which is
            ' why it is queued on its own.
            EnqueueDropProcedure("belterex.sp_SPTBCH_VS_EVTIA", True)
            ' An event is inserted only when no row has the same seven key values; an existing row
            ' is left untouched. Sending the same event again with other field values therefore
            ' changes nothing and raises no error. NULL flags become 0, and @IAPrem above 1 is
            ' clamped to 1. Any other nonzero value still lands as 1 in the bit column. @TDEven
            ' goes through the same style-102 conversion in the lookup and in the insert, so both
            ' compare the same datetime. A string that style 102 (yyyy.mm.dd) cannot read raises
            ' an error before anything is written. A NULL in any key parameter makes the count 0,
            ' and the insert then fails on the NOT NULL column.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_VS_EVTIA" & vbNewLine &
                            "       @RacTau char(2)," & vbNewLine &
                            "       @TDEven varchar(10)," & vbNewLine &
                            "       @TDFinSail varchar(10)," & vbNewLine &
                            "       @NatSail int," & vbNewLine &
                            "       @NomTau varchar(10)," & vbNewLine &
                            "       @NomMer varchar(10)," & vbNewLine &
                            "       @TypeEven char(2)," & vbNewLine &
                            "       @NumBul varchar(15)," & vbNewLine &
                            "       @PaysCheptel varchar(2)," & vbNewLine &
                            "       @Cheptel varchar(8)," & vbNewLine &
                            "       @PaysMer char(2)," & vbNewLine &
                            "       @NumMer varchar(12)," & vbNewLine &
                            "       @PaysTau char(2)," & vbNewLine &
                            "       @NumTau varchar(12)," & vbNewLine &
                            "       @PaysBovin char(2)," & vbNewLine &
                            "       @Bovin varchar(12)," & vbNewLine &
                            "       @NuTraTau varchar(5)," & vbNewLine &
                            "       @RaceMer char(2)," & vbNewLine &
                            "       @TermeSup varchar(10)," & vbNewLine &
                            "       @TermeInf varchar(10)," & vbNewLine &
                            "       @Utilise int," & vbNewLine &
                            "       @IAPrem int," & vbNewLine &
                            "       @OrgSIG char(4)," & vbNewLine &
                            "       @TDCrea varchar(30)" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "     IF (@Utilise is NULL) SET @Utilise=0;" & vbNewLine &
                            "     IF (@IAPrem is NULL) SET @IAPrem=0;" & vbNewLine &
                            "     IF (@IAPrem > 1) SET @IAPrem=1;" & vbNewLine &
                            vbNewLine &
                            "     DECLARE @NbEvt int;" & vbNewLine &
                            "     SELECT @NbEvt = (SELECT COUNT(*) FROM belterex.EVTREPRO" & vbNewLine &
                            "                      WHERE (PaysBovin=@PaysBovin)" & vbNewLine &
                            "                        AND (Bovin=@Bovin)" & vbNewLine &
                            "                        AND (PaysMer=@PaysMer)" & vbNewLine &
                            "                        AND (NumMer=@NumMer)" & vbNewLine &
                            "                        AND (PaysTau=@PaysTau)" & vbNewLine &
                            "                        AND (NumTau=@NumTau)" & vbNewLine &
                            "                        AND (TDEven=CONVERT(datetime, @TDEven, 102))" & vbNewLine &
                            "                     )" & vbNewLine &
                            vbNewLine &
                            "     IF (@NbEvt=0)" & vbNewLine &
                            "     BEGIN" & vbNewLine &
                            "          INSERT INTO belterex.EVTREPRO" & vbNewLine &
                            "                 (RacTau," & vbNewLine &
                            "                  TDEven," & vbNewLine &
                            "                  TDFinSail," & vbNewLine &
                            "                  NatSail," & vbNewLine &
                            "                  NomTau," & vbNewLine &
                            "                  NomMer," & vbNewLine &
                            "                  TypeEven," & vbNewLine &
                            "                  NumBul," & vbNewLine &
                            "                  PaysCheptel," & vbNewLine &
                            "                  Cheptel," & vbNewLine &
                            "                  PaysMer," & vbNewLine &
                            "                  NumMer," & vbNewLine &
                            "                  PaysTau," & vbNewLine &
                            "                  NumTau," & vbNewLine &
                            "                  PaysBovin," & vbNewLine &
                            "                  Bovin," & vbNewLine &
                            "                  NuTraTau," & vbNewLine &
                            "                  RaceMer," & vbNewLine &
                            "                  TermeSup," & vbNewLine &
                            "                  TermeInf," & vbNewLine &
                            "                  Utilise," & vbNewLine &
                            "                  IAPrem," & vbNewLine &
                            "                  OrgSIG," & vbNewLine &
                            "                  TDCrea)" & vbNewLine &
                            "          VALUES" & vbNewLine &
                            "                 (@RacTau," & vbNewLine &
                            "                  CONVERT(datetime, @TDEven, 102)," & vbNewLine &
                            "                  CONVERT(datetime, @TDFinSail, 102)," & vbNewLine &
                            "                  @NatSail," & vbNewLine &
                            "                  @NomTau," & vbNewLine &
                            "                  @NomMer," & vbNewLine &
                            "                  @TypeEven," & vbNewLine &
                            "                  @NumBul," & vbNewLine &
                            "                  @PaysCheptel," & vbNewLine &
                            "                  @Cheptel," & vbNewLine &
                            "                  @PaysMer," & vbNewLine &
                            "                  @NumMer," & vbNewLine &
                            "                  @PaysTau," & vbNewLine &
                            "                  @NumTau," & vbNewLine &
                            "                  @PaysBovin," & vbNewLine &
                            "                  @Bovin," & vbNewLine &
                            "                  @NuTraTau," & vbNewLine &
                            "                  @RaceMer," & vbNewLine &
                            "                  CONVERT(datetime, @TermeSup, 102)," & vbNewLine &
                            "                  CONVERT(datetime, @TermeInf, 102)," & vbNewLine &
                            "                  @Utilise," & vbNewLine &
                            "                  @IAPrem," & vbNewLine &
                            "                  @OrgSIG," & vbNewLine &
                            "                  CONVERT(datetime, @TDCrea, 102));" & vbNewLine &
                            "     END" & vbNewLine &
                            vbNewLine &
                            vbNewLine &
                            "END")

            ' The ME procedure is dropped and recreated for the same reason as the IA one: the
            ' CREATE then works whether or not it already existed.
            EnqueueDropProcedure("belterex.sp_SPTBCH_VS_EVTME", True)
            ' A missing mother is defaulted to the animal itself: PaysMer and NumMer are taken
            ' from PaysBovin and Bovin, and RaceMer becomes '00'. These defaults are set before
            ' the duplicate count, so the lookup and the insert use the same key. TypeEven is
            ' always stored as 'ME', whatever @TypeEven holds. Flags are handled as in
            ' sp_SPTBCH_VS_EVTIA.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_VS_EVTME" & vbNewLine &
                            "       @RacTau char(2)," & vbNewLine &
                            "       @TDEven varchar(10)," & vbNewLine &
                            "       @TDFinSail varchar(10)," & vbNewLine &
                            "       @NatSail int," & vbNewLine &
                            "       @NomTau varchar(10)," & vbNewLine &
                            "       @NomMer varchar(10)," & vbNewLine &
                            "       @TypeEven char(2)," & vbNewLine &
                            "       @NumBul varchar(15)," & vbNewLine &
                            "       @PaysCheptel varchar(2)," & vbNewLine &
                            "       @Cheptel varchar(8)," & vbNewLine &
                            "       @PaysMer char(2)," & vbNewLine &
                            "       @NumMer varchar(12)," & vbNewLine &
                            "       @PaysTau char(2)," & vbNewLine &
                            "       @NumTau varchar(12)," & vbNewLine &
                            "       @PaysBovin char(2)," & vbNewLine &
                            "       @Bovin varchar(12)," & vbNewLine &
                            "       @NuTraTau varchar(5)," & vbNewLine &
                            "       @RaceMer char(2)," & vbNewLine &
                            "       @TermeSup varchar(10)," & vbNewLine &
                            "       @TermeInf varchar(10)," & vbNewLine &
                            "       @Utilise int," & vbNewLine &
                            "       @IAPrem int," & vbNewLine &
                            "       @OrgSIG char(4)," & vbNewLine &
                            "       @TDCrea varchar(30)" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "     IF (@Utilise is NULL) SET @Utilise=0;" & vbNewLine &
                            "     IF (@IAPrem is NULL) SET @IAPrem=0;" & vbNewLine &
                            "     IF (@IAPrem > 1) SET @IAPrem=1;" & vbNewLine &
                            "     IF (@PaysMer is NULL) SET @PaysMer=@PaysBovin;" & vbNewLine &
                            "     IF (@NumMer is NULL) SET @NumMer=@Bovin;" & vbNewLine &
                            "     IF (@RaceMer is NULL) SET @RaceMer='00';" & vbNewLine &
                            vbNewLine &
                            "     DECLARE @NbEvt int;" & vbNewLine &
                            "     SELECT @NbEvt = (SELECT COUNT(*) FROM belterex.EVTREPRO" & vbNewLine &
                            "                      WHERE (PaysBovin=@PaysBovin)" & vbNewLine &
                            "                        AND (Bovin=@Bovin)" & vbNewLine &
                            "                        AND (PaysMer=@PaysMer)" & vbNewLine &
                            "                        AND (NumMer=@NumMer)" & vbNewLine &
                            "                        AND (PaysTau=@PaysTau)" & vbNewLine &
                            "                        AND (NumTau=@NumTau)" & vbNewLine &
                            "                        AND (TDEven=CONVERT(datetime, @TDEven, 102))" & vbNewLine &
                            "                     )" & vbNewLine &
                            vbNewLine &
                            "     IF (@NbEvt=0)" & vbNewLine &
                            "     BEGIN" & vbNewLine &
                            "          INSERT INTO belterex.EVTREPRO" & vbNewLine &
                            "                 (RacTau," & vbNewLine &
                            "                  TDEven," & vbNewLine &
                            "                  TDFinSail," & vbNewLine &
                            "                  NatSail," & vbNewLine &
                            "                  NomTau," & vbNewLine &
                            "                  NomMer," & vbNewLine &
                            "                  TypeEven," & vbNewLine &
                            "                  NumBul," & vbNewLine &
                            "                  PaysCheptel," & vbNewLine &
                            "                  Cheptel," & vbNewLine &
                            "                  PaysMer," & vbNewLine &
                            "                  NumMer," & vbNewLine &
                            "                  PaysTau," & vbNewLine &
                            "                  NumTau," & vbNewLine &
                            "                  PaysBovin," & vbNewLine &
                            "                  Bovin," & vbNewLine &
                            "                  NuTraTau," & vbNewLine &
                            "                  RaceMer," & vbNewLine &
                            "                  TermeSup," & vbNewLine &
                            "                  TermeInf," & vbNewLine &
                            "                  Utilise," & vbNewLine &
                            "                  IAPrem," & vbNewLine &
                            "                  OrgSIG," & vbNewLine &
                            "                  TDCrea)" & vbNewLine &
                            "          VALUES" & vbNewLine &
                            "                 (@RacTau," & vbNewLine &
                            "                  CONVERT(datetime, @TDEven, 102)," & vbNewLine &
                            "                  CONVERT(datetime, @TDFinSail, 102)," & vbNewLine &
                            "                  @NatSail," & vbNewLine &
                            "                  @NomTau," & vbNewLine &
                            "                  @NomMer," & vbNewLine &
                            "                  'ME'," & vbNewLine &
                            "                  @NumBul," & vbNewLine &
                            "                  @PaysCheptel," & vbNewLine &
                            "                  @Cheptel," & vbNewLine &
                            "                  @PaysMer," & vbNewLine &
                            "                  @NumMer," & vbNewLine &
                            "                  @PaysTau," & vbNewLine &
                            "                  @NumTau," & vbNewLine &
                            "                  @PaysBovin," & vbNewLine &
                            "                  @Bovin," & vbNewLine &
                            "                  @NuTraTau," & vbNewLine &
                            "                  @RaceMer," & vbNewLine &
                            "                  CONVERT(datetime, @TermeSup, 102)," & vbNewLine &
                            "                  CONVERT(datetime, @TermeInf, 102)," & vbNewLine &
                            "                  @Utilise," & vbNewLine &
                            "                  @IAPrem," & vbNewLine &
                            "                  @OrgSIG," & vbNewLine &
                            "                  CONVERT(datetime, @TDCrea, 102));" & vbNewLine &
                            "     END" & vbNewLine &
                            vbNewLine &
                            "END")

            ' This drop allows the CREATE below to run on a database with or without the MN
            ' procedure.
            EnqueueDropProcedure("belterex.sp_SPTBCH_VS_EVTMN", True)
            ' The flag defaults, the seven-column duplicate check and the insert-only-if-absent
            ' rule match sp_SPTBCH_VS_EVTIA. @TDCrea is read with style 102 like the other dates.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_VS_EVTMN" & vbNewLine &
                            "       @RacTau char(2)," & vbNewLine &
                            "       @TDEven varchar(10)," & vbNewLine &
                            "       @TDFinSail varchar(10)," & vbNewLine &
                            "       @NatSail int," & vbNewLine &
                            "       @NomTau varchar(10)," & vbNewLine &
                            "       @NomMer varchar(10)," & vbNewLine &
                            "       @TypeEven char(2)," & vbNewLine &
                            "       @NumBul varchar(15)," & vbNewLine &
                            "       @PaysCheptel varchar(2)," & vbNewLine &
                            "       @Cheptel varchar(8)," & vbNewLine &
                            "       @PaysMer char(2)," & vbNewLine &
                            "       @NumMer varchar(12)," & vbNewLine &
                            "       @PaysTau char(2)," & vbNewLine &
                            "       @NumTau varchar(12)," & vbNewLine &
                            "       @PaysBovin char(2)," & vbNewLine &
                            "       @Bovin varchar(12)," & vbNewLine &
                            "       @NuTraTau varchar(5)," & vbNewLine &
                            "       @RaceMer char(2)," & vbNewLine &
                            "       @TermeSup varchar(10)," & vbNewLine &
                            "       @TermeInf varchar(10)," & vbNewLine &
                            "       @Utilise int," & vbNewLine &
                            "       @IAPrem int," & vbNewLine &
                            "       @OrgSIG char(4)," & vbNewLine &
                            "       @TDCrea varchar(30)" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "     IF (@Utilise is NULL) SET @Utilise=0;" & vbNewLine &
                            "     IF (@IAPrem is NULL) SET @IAPrem=0;" & vbNewLine &
                            "     IF (@IAPrem > 1) SET @IAPrem=1;" & vbNewLine &
                            "     IF (@TDFinSail is NULL) SET @TDFinSail=@TDEven;" & vbNewLine &
                            vbNewLine &
                            "     DECLARE @NbEvt int;" & vbNewLine &
                            "     SELECT @NbEvt = (SELECT COUNT(*) FROM belterex.EVTREPRO" & vbNewLine &
                            "                      WHERE (PaysBovin=@PaysBovin)" & vbNewLine &
                            "                        AND (Bovin=@Bovin)" & vbNewLine &
                            "                        AND (PaysMer=@PaysMer)" & vbNewLine &
                            "                        AND (NumMer=@NumMer)" & vbNewLine &
                            "                        AND (PaysTau=@PaysTau)" & vbNewLine &
                            "                        AND (NumTau=@NumTau)" & vbNewLine &
                            "                        AND (TDEven=CONVERT(datetime, @TDEven, 102))" & vbNewLine &
                            "                     )" & vbNewLine &
                            vbNewLine &
                            "     IF (@NbEvt=0)" & vbNewLine &
                            "     BEGIN" & vbNewLine &
                            "          INSERT INTO belterex.EVTREPRO" & vbNewLine &
                            "                 (RacTau," & vbNewLine &
                            "                  TDEven," & vbNewLine &
                            "                  TDFinSail," & vbNewLine &
                            "                  NatSail," & vbNewLine &
                            "                  NomTau," & vbNewLine &
                            "                  NomMer," & vbNewLine &
                            "                  TypeEven," & vbNewLine &
                            "                  NumBul," & vbNewLine &
                            "                  PaysCheptel," & vbNewLine &
                            "                  Cheptel," & vbNewLine &
                            "                  PaysMer," & vbNewLine &
                            "                  NumMer," & vbNewLine &
                            "                  PaysTau," & vbNewLine &
                            "                  NumTau," & vbNewLine &
                            "                  PaysBovin," & vbNewLine &
                            "                  Bovin," & vbNewLine &
                            "                  NuTraTau," & vbNewLine &
                            "                  RaceMer," & vbNewLine &
                            "                  TermeSup," & vbNewLine &
                            "                  TermeInf," & vbNewLine &
                            "                  Utilise," & vbNewLine &
                            "                  IAPrem," & vbNewLine &
                            "                  OrgSIG," & vbNewLine &
                            "                  TDCrea)" & vbNewLine &
                            "          VALUES" & vbNewLine &
                            "                 (@RacTau," & vbNewLine &
                            "                  CONVERT(datetime, @TDEven, 102)," & vbNewLine &
                            "                  CONVERT(datetime, @TDFinSail, 102)," & vbNewLine &
                            "                  @NatSail," & vbNewLine &
                            "                  @NomTau," & vbNewLine &
                            "                  @NomMer," & vbNewLine &
                            "                  @TypeEven," & vbNewLine &
                            "                  @NumBul," & vbNewLine &
                            "                  @PaysCheptel," & vbNewLine &
                            "                  @Cheptel," & vbNewLine &
                            "                  @PaysMer," & vbNewLine &
                            "                  @NumMer," & vbNewLine &
                            "                  @PaysTau," & vbNewLine &
                            "                  @NumTau," & vbNewLine &
                            "                  @PaysBovin," & vbNewLine &
                            "                  @Bovin," & vbNewLine &
                            "                  @NuTraTau," & vbNewLine &
                            "                  @RaceMer," & vbNewLine &
                            "                  CONVERT(datetime, @TermeSup, 102)," & vbNewLine &
                            "                  CONVERT(datetime, @TermeInf, 102)," & vbNewLine &
                            "                  @Utilise," & vbNewLine &
                            "                  @IAPrem," & vbNewLine &
                            "                  @OrgSIG," & vbNewLine &
                            "                  CONVERT(datetime,@TDCrea, 102));" & vbNewLine &
                            "     END" & vbNewLine &
                            vbNewLine &
                            "END")

            ' This drop allows the CREATE below to run on a database with or without the TE
            ' procedure.
            EnqueueDropProcedure("belterex.sp_SPTBCH_VS_EVTTE", True)
            ' The body is the same as sp_SPTBCH_VS_EVTIA, with @TypeEven stored as given. A change
            ' to the key check or to the flag rules has to be repeated in all four VS_EVT
            ' procedures.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_VS_EVTTE" & vbNewLine &
                            "       @RacTau char(2)," & vbNewLine &
                            "       @TDEven varchar(10)," & vbNewLine &
                            "       @TDFinSail varchar(10)," & vbNewLine &
                            "       @NatSail int," & vbNewLine &
                            "       @NomTau varchar(10)," & vbNewLine &
                            "       @NomMer varchar(10)," & vbNewLine &
                            "       @TypeEven char(2)," & vbNewLine &
                            "       @NumBul varchar(15)," & vbNewLine &
                            "       @PaysCheptel varchar(2)," & vbNewLine &
                            "       @Cheptel varchar(8)," & vbNewLine &
                            "       @PaysMer char(2)," & vbNewLine &
                            "       @NumMer varchar(12)," & vbNewLine &
                            "       @PaysTau char(2)," & vbNewLine &
                            "       @NumTau varchar(12)," & vbNewLine &
                            "       @PaysBovin char(2)," & vbNewLine &
                            "       @Bovin varchar(12)," & vbNewLine &
                            "       @NuTraTau varchar(5)," & vbNewLine &
                            "       @RaceMer char(2)," & vbNewLine &
                            "       @TermeSup varchar(10)," & vbNewLine &
                            "       @TermeInf varchar(10)," & vbNewLine &
                            "       @Utilise int," & vbNewLine &
                            "       @IAPrem int," & vbNewLine &
                            "       @OrgSIG char(4)," & vbNewLine &
                            "       @TDCrea varchar(30)" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "     IF (@Utilise is NULL) SET @Utilise=0;" & vbNewLine &
                            "     IF (@IAPrem is NULL) SET @IAPrem=0;" & vbNewLine &
                            "     IF (@IAPrem > 1) SET @IAPrem=1;" & vbNewLine &
                            vbNewLine &
                            "     DECLARE @NbEvt int;" & vbNewLine &
                            "     SELECT @NbEvt = (SELECT COUNT(*) FROM belterex.EVTREPRO" & vbNewLine &
                            "                      WHERE (PaysBovin=@PaysBovin)" & vbNewLine &
                            "                        AND (Bovin=@Bovin)" & vbNewLine &
                            "                        AND (PaysMer=@PaysMer)" & vbNewLine &
                            "                        AND (NumMer=@NumMer)" & vbNewLine &
                            "                        AND (PaysTau=@PaysTau)" & vbNewLine &
                            "                        AND (NumTau=@NumTau)" & vbNewLine &
                            "                        AND (TDEven=CONVERT(datetime, @TDEven, 102))" & vbNewLine &
                            "                     )" & vbNewLine &
                            vbNewLine &
                            "     IF (@NbEvt=0)" & vbNewLine &
                            "     BEGIN" & vbNewLine &
                            "          INSERT INTO belterex.EVTREPRO" & vbNewLine &
                            "                 (RacTau," & vbNewLine &
                            "                  TDEven," & vbNewLine &
                            "                  TDFinSail," & vbNewLine &
                            "                  NatSail," & vbNewLine &
                            "                  NomTau," & vbNewLine &
                            "                  NomMer," & vbNewLine &
                            "                  TypeEven," & vbNewLine &
                            "                  NumBul," & vbNewLine &
                            "                  PaysCheptel," & vbNewLine &
                            "                  Cheptel," & vbNewLine &
                            "                  PaysMer," & vbNewLine &
                            "                  NumMer," & vbNewLine &
                            "                  PaysTau," & vbNewLine &
                            "                  NumTau," & vbNewLine &
                            "                  PaysBovin," & vbNewLine &
                            "                  Bovin," & vbNewLine &
                            "                  NuTraTau," & vbNewLine &
                            "                  RaceMer," & vbNewLine &
                            "                  TermeSup," & vbNewLine &
                            "                  TermeInf," & vbNewLine &
                            "                  Utilise," & vbNewLine &
                            "                  IAPrem," & vbNewLine &
                            "                  OrgSIG," & vbNewLine &
                            "                  TDCrea)" & vbNewLine &
                            "          VALUES" & vbNewLine &
                            "                 (@RacTau," & vbNewLine &
                            "                  CONVERT(datetime, @TDEven, 102)," & vbNewLine &
                            "                  CONVERT(datetime, @TDFinSail, 102)," & vbNewLine &
                            "                  @NatSail," & vbNewLine &
                            "                  @NomTau," & vbNewLine &
                            "                  @NomMer," & vbNewLine &
                            "                  @TypeEven," & vbNewLine &
                            "                  @NumBul," & vbNewLine &
                            "                  @PaysCheptel," & vbNewLine &
                            "                  @Cheptel," & vbNewLine &
                            "                  @PaysMer," & vbNewLine &
                            "                  @NumMer," & vbNewLine &
                            "                  @PaysTau," & vbNewLine &
                            "                  @NumTau," & vbNewLine &
                            "                  @PaysBovin," & vbNewLine &
                            "                  @Bovin," & vbNewLine &
                            "                  @NuTraTau," & vbNewLine &
                            "                  @RaceMer," & vbNewLine &
                            "                  CONVERT(datetime, @TermeSup, 102)," & vbNewLine &
                            "                  CONVERT(datetime, @TermeInf, 102)," & vbNewLine &
                            "                  @Utilise," & vbNewLine &
                            "                  @IAPrem," & vbNewLine &
                            "                  @OrgSIG," & vbNewLine &
                            "                  CONVERT(datetime,@TDCrea, 102));" & vbNewLine &
                            "     END" & vbNewLine &
                            vbNewLine &
                            "END")

            ' This drop allows the CREATE below to run on a database with or without the truncate
            ' procedure.
            EnqueueDropProcedure("belterex.sp_SPGLBE_EVTREPRO", True)
            ' The procedure takes no parameters and removes every row of EVTREPRO at once.
            ' TRUNCATE does not fire DELETE triggers. This is a separate CREATE batch because
            ' CREATE PROCEDURE must start its batch.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPGLBE_EVTREPRO" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "     TRUNCATE TABLE belterex.EVTREPRO;" & vbNewLine &
                            vbNewLine &
                            "END")

            ' V_ELEVEURS_OC_DERNIER_RECENSEMENT is schema-bound and reads V_RECENSEMENT_OC. SQL
            ' Server refuses to drop an object that a schema-bound view depends on, so this view
            ' has to go first, before the census view it reads.
            EnqueueDropView("belterex.V_ELEVEURS_OC_DERNIER_RECENSEMENT", True)
            ' This drop can only run once the dependent view above is gone. The census view is
            ' recreated before the view that reads it, in the reverse order of the drops.
            EnqueueDropView("belterex.V_RECENSEMENT_OC", True)
            ' PIVOT groups by every column the inner SELECT returns except Categorie and Effectif.
            ' Here that is CpCheptel, Cheptel and Annee, which yields one row per herd and year.
            ' Adding another column to the inner SELECT would split those rows. Categories not
            ' listed in the IN clause are ignored. Several ROC rows with the same category for one
            ' herd and year are summed. A category with no row gives NULL, which ISNULL turns into
            ' 0. Example: a herd-year with EFOLAN rows of 80 and 40 and no EFOVAN row gives
            ' OvinsLaitAnneePassee 120, OvinsViandeAnneePassee 0 and OvinsAnneePasse 120.
            ' SCHEMABINDING needs the two-part name belterex.ROC and blocks changes to the ROC
            ' columns used here while the view exists.
            EnqueueWithInfo("CREATE VIEW belterex.V_RECENSEMENT_OC" & vbNewLine &
                            "WITH SCHEMABINDING" & vbNewLine &
                            "AS" & vbNewLine &
                            vbNewLine &
                            "  SELECT CpCheptel," & vbNewLine &
                            "         Cheptel," & vbNewLine &
                            "         Annee," & vbNewLine &
                            "         ISNULL([EFOLAN],0) AS OvinsLaitAnneePassee," & vbNewLine &
                            "         ISNULL([EFOVAN],0) AS OvinsViandeAnneePassee," & vbNewLine &
                            "         (ISNULL([EFOLAN],0)+ISNULL([EFOVAN],0)) AS OvinsAnneePasse," & vbNewLine &
                            "         ISNULL([REOLAN],0) AS OvinsLaitReproducteurs," & vbNewLine &
                            "         ISNULL([REOVAN],0) AS OvinsViandeReproducteurs," & vbNewLine &
                            "         (ISNULL([REOLAN],0)+ISNULL([REOVAN],0)) AS OvinsReproducteurs," & vbNewLine &
                            "         ISNULL([EFOEAP],0) AS OvinsEngraissesAnneePassee," & vbNewLine &
                            "         ISNULL([EFCAAN],0) AS CaprinsLaitAnneePassee," & vbNewLine &
                            "         ISNULL([EFCVAN],0) AS CaprinsViandeAnneePassee," & vbNewLine &
                            "         (ISNULL([EFCAAN],0)+ISNULL([EFCVAN],0)) AS CaprinsAnneePasse," & vbNewLine &
                            "         ISNULL([RECAAN],0) AS CaprinsLaitReproducteurs," & vbNewLine &
                            "         ISNULL([RECVAN],0) AS CaprinsViandeReproducteurs," & vbNewLine &
                            "         (ISNULL([RECAAN],0)+ISNULL([RECVAN],0)) AS CaprinsReproducteurs," & vbNewLine &
                            "         ISNULL([EFCEAP],0) AS CaprinsEngraissesAnneePassee" & vbNewLine &
                            "  FROM" & vbNewLine &
                            "    (SELECT CpCheptel," & vbNewLine &
                            "            Cheptel," & vbNewLine &
                            "            Annee," & vbNewLine &
                            "            Categorie," & vbNewLine &
                            "            Effectif" & vbNewLine &
                            "     FROM belterex.ROC" & vbNewLine &
                            "    ) AS Recensement" & vbNewLine &
                            "  PIVOT (Sum(Effectif) FOR Categorie" & vbNewLine &
                            "         IN ([EFOLAN]," & vbNewLine &
                            "             [EFOVAN]," & vbNewLine &
                            "             [REOLAN]," & vbNewLine &
                            "             [REOVAN]," & vbNewLine &
                            "             [EFOEAP]," & vbNewLine &
                            "             [EFCAAN]," & vbNewLine &
                            "             [EFCVAN]," & vbNewLine &
                            "             [RECAAN]," & vbNewLine &
                            "             [RECVAN]," & vbNewLine &
                            "             [EFCEAP])" & vbNewLine &
                            "        ) AS Pvt")

            ' TOP(100000) is what lets this view carry an ORDER BY, which SQL Server otherwise
            ' rejects inside a view. The ORDER BY only decides which rows the TOP keeps; it does
            ' not order what a caller reads unless the caller sorts too. Sorted by Cheptel, rows
            ' past the 100000th are not returned. Both joins are LEFT JOINs, so an active breeder
            ' with no census row still appears, with every rec column NULL rather than 0. The
            ' ISNULL defaults in V_RECENSEMENT_OC only apply to herd-year rows that exist. The
            ' year comes from V_MAX_RECENSEMENT_OC and is matched to the census on Cheptel and
            ' Annee only. CpCheptel is not part of either join. This view depends on
            ' V_RECENSEMENT_OC, so it must be created after it.
            EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_OC_DERNIER_RECENSEMENT" & vbNewLine &
                            "WITH SCHEMABINDING" & vbNewLine &
                            "AS" & vbNewLine &
                            vbNewLine &
                            "  SELECT TOP(100000)" & vbNewLine &
                            "         el.Departement," & vbNewLine &
                            "         el.CpCheptel," & vbNewLine &
                            "         el.Cheptel," & vbNewLine &
                            "         el.TDDebPrOvin," & vbNewLine &
                            "         el.TDDebPrCaprin," & vbNewLine &
                            "         el.CpIndic," & vbNewLine &
                            "         el.Indic," & vbNewLine &
                            "         el.TDDebAff," & vbNewLine &
                            "         el.TDFinAff," & vbNewLine &
                            "         el.BcDefType," & vbNewLine &
                            "         rec.Annee," & vbNewLine &
                            "         rec.OvinsLaitAnneePassee," & vbNewLine &
                            "         rec.OvinsViandeAnneePassee," & vbNewLine &
                            "         rec.OvinsAnneePasse," & vbNewLine &
                            "         rec.OvinsLaitReproducteurs," & vbNewLine &
                            "         rec.OvinsViandeReproducteurs," & vbNewLine &
                            "         rec.OvinsReproducteurs," & vbNewLine &
                            "         rec.OvinsEngraissesAnneePassee," & vbNewLine &
                            "         rec.CaprinsLaitAnneePassee," & vbNewLine &
                            "         rec.CaprinsViandeAnneePassee," & vbNewLine &
                            "         rec.CaprinsAnneePasse," & vbNewLine &
                            "         rec.CaprinsLaitReproducteurs," & vbNewLine &
                            "         rec.CaprinsViandeReproducteurs," & vbNewLine &
                            "         rec.CaprinsReproducteurs," & vbNewLine &
                            "         rec.CaprinsEngraissesAnneePassee" & vbNewLine &
                            "   FROM (belterex.V_ELEVEURS_OC_ACTIFS el" & vbNewLine &
                            "   LEFT JOIN belterex.V_MAX_RECENSEMENT_OC mr" & vbNewLine &
                            "   ON el.Cheptel = mr.Cheptel)" & vbNewLine &
                            "   LEFT JOIN belterex.V_RECENSEMENT_OC rec" & vbNewLine &
                            "   ON (mr.MaxAnnee = rec.Annee AND mr.Cheptel = rec.Cheptel)" & vbNewLine &
                            "   ORDER BY el.Cheptel ASC;")

            ' COURRIER is dropped with all its rows and recreated empty, first as a heap, with the
            ' clustered key added at the end.
            EnqueueDropTable("[belterex].[COURRIER]", True)
            ' The table is created as a heap, and its primary key on RefCou is added after the
            ' indexes. Departement is stored directly rather than derived.
            EnqueueWithInfo("CREATE TABLE [belterex].[COURRIER] (" & vbNewLine &
                            "  [RefCou] bigint NOT NULL," & vbNewLine &
                            "  [TypCou] varchar(100) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [CpCheptel] char(2) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [NomDest] varchar(35) COLLATE French_CI_AS NOT NULL," & vbNewLine &
                            "  [NbEnvoi] int NOT NULL," & vbNewLine &
                            "  [TDRappel] datetime NULL," & vbNewLine &
                            "  [TDEdition] datetime NULL," & vbNewLine &
                            "  [TDOuv] datetime NOT NULL," & vbNewLine &
                            "  [TDClo] datetime NULL," & vbNewLine &
                            "  [Departement] char(2) COLLATE French_CI_AS NOT NULL" & vbNewLine &
                            ")" & vbNewLine &
                            "ON [BELTEREX]")

            ' This index follows the herd identifier pair in order, CpCheptel then Cheptel, so it
            ' helps filters that start with CpCheptel.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [COURRIER_idx] ON [belterex].[COURRIER]" & vbNewLine &
                            "  ([CpCheptel], [Cheptel])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")

            ' TypCou is up to 100 characters, so each key in this index can be that wide.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [COURRIER_idx2] ON [belterex].[COURRIER]" & vbNewLine &
                            "  ([TypCou])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")

            ' Departement comes straight from the caller of sp_SPTBCH_V_COURRIER, and this index
            ' serves filtering by it.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [COURRIER_idx3] ON [belterex].[COURRIER]" & vbNewLine &
                            "  ([Departement])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")

            ' TDOuv is the only NOT NULL date of COURRIER, so every row appears in this index.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [COURRIER_idx4] ON [belterex].[COURRIER]" & vbNewLine &
                            "  ([TDOuv])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")

            ' TDRappel may be NULL, and NULL rows are indexed too.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [COURRIER_idx5] ON [belterex].[COURRIER]" & vbNewLine &
                            "  ([TDRappel])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")

            ' TDEdition may be NULL, like TDRappel.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [COURRIER_idx6] ON [belterex].[COURRIER]" & vbNewLine &
                            "  ([TDEdition])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")

            ' TDClo may be NULL, like the other optional dates.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [COURRIER_idx7] ON [belterex].[COURRIER]" & vbNewLine &
                            "  ([TDClo])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  DROP_EXISTING = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  SORT_IN_TEMPDB = OFF," & vbNewLine &
                            "  ONLINE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [INDEX]")

            ' The clustered primary key is added after the nonclustered indexes. Adding a
            ' clustered index rebuilds every nonclustered index on the table, which costs nothing
            ' here because COURRIER was just created and is empty. IGNORE_DUP_KEY OFF makes a
            ' duplicate RefCou raise an error.
            EnqueueWithInfo("ALTER TABLE [belterex].[COURRIER]" & vbNewLine &
                            "ADD CONSTRAINT [COURRIER_pk]" & vbNewLine &
                            "PRIMARY KEY CLUSTERED ([RefCou])" & vbNewLine &
                            "WITH (" & vbNewLine &
                            "  PAD_INDEX = OFF," & vbNewLine &
                            "  IGNORE_DUP_KEY = OFF," & vbNewLine &
                            "  STATISTICS_NORECOMPUTE = OFF," & vbNewLine &
                            "  ALLOW_ROW_LOCKS = ON," & vbNewLine &
                            "  ALLOW_PAGE_LOCKS = ON)" & vbNewLine &
                            "ON [BELTEREX]")

            ' The drop lets the CREATE below work whether or not the procedure existed, and it
            ' discards any permissions granted on it.
            EnqueueDropProcedure("belterex.sp_SPTBCH_V_COURRIER", True)
            ' @RefCou is decimal(9,0), so it carries at most 999999999 even though the column is
            ' bigint. Unlike the other procedures, Departement comes from the caller instead of
            ' being cut from an identifier, and a NULL fails the NOT NULL column. There is no
            ' existence check, so a RefCou already present fails COURRIER_pk. The four dates are
            ' read with style 102, and TDOuv must convert to a non-NULL value.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_COURRIER" & vbNewLine &
                            "       @RefCou decimal(9,0)," & vbNewLine &
                            "       @TypCou varchar(100)," & vbNewLine &
                            "       @CpCheptel char(2)," & vbNewLine &
                            "       @Cheptel char(8)," & vbNewLine &
                            "       @NomDest varchar(35)," & vbNewLine &
                            "       @NbEnvoi int," & vbNewLine &
                            "       @TDRappel varchar(10)," & vbNewLine &
                            "       @TDEdition varchar(10)," & vbNewLine &
                            "       @TDOuv varchar(10)," & vbNewLine &
                            "       @TDClo varchar(10)," & vbNewLine &
                            "       @Departement varchar(2)" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "     INSERT INTO belterex.COURRIER" & vbNewLine &
                            "         (RefCou," & vbNewLine &
                            "          TypCou," & vbNewLine &
                            "          CpCheptel," & vbNewLine &
                            "          Cheptel," & vbNewLine &
                            "          NomDest," & vbNewLine &
                            "          NbEnvoi," & vbNewLine &
                            "          TDRappel," & vbNewLine &
                            "          TDEdition," & vbNewLine &
                            "          TDOuv," & vbNewLine &
                            "          TDClo," & vbNewLine &
                            "          Departement)" & vbNewLine &
                            "     VALUES" & vbNewLine &
                            "         (@RefCou," & vbNewLine &
                            "          @TypCou," & vbNewLine &
                            "          @CpCheptel," & vbNewLine &
                            "          @Cheptel," & vbNewLine &
                            "          @NomDest," & vbNewLine &
                            "          @NbEnvoi," & vbNewLine &
                            "          CONVERT(datetime, @TDRappel, 102)," & vbNewLine &
                            "          CONVERT(datetime, @TDEdition, 102)," & vbNewLine &
                            "          CONVERT(datetime, @TDOuv, 102)," & vbNewLine &
                            "          CONVERT(datetime, @TDClo, 102)," & vbNewLine &
                            "          @Departement);" & vbNewLine &
                            vbNewLine &
                            "END")

            ' Departement is added as nullable first. CL_ECHANGE is altered rather than recreated,
            ' so it keeps its existing rows, and adding a NOT NULL column with no default fails on
            ' a table that already holds rows.
            Enqueue("ALTER TABLE belterex.CL_ECHANGE ADD Departement char(2) NULL;")
            ' This backfills every existing row with the first two characters of Cheptel, the same
            ' cut the upsert procedure below applies to new rows. A Cheptel of "ABCDEFGH" gives
            ' Departement "AB". A row whose Cheptel is NULL gets NULL here, which makes the next
            ' statement fail.
            Enqueue("UPDATE belterex.CL_ECHANGE SET Departement=LEFT(Cheptel, 2);")
            ' Tightening the column to NOT NULL succeeds only after the backfill, so this
            ' statement must stay after the UPDATE. From here on, every insert into CL_ECHANGE has
            ' to supply Departement, which is why the procedure below now writes it.
            Enqueue("ALTER TABLE belterex.CL_ECHANGE ALTER COLUMN Departement char(2) NOT NULL;")

            ' This is an upsert keyed on NUMEUL and DATE_CONTROLE, with the date read with style
            ' 102 in both the count and the branch that follows. On insert, Cheptel and
            ' Departement are cut from @UL: 8 and 2 characters, so "ABCDEFGHIJKLM" gives
            ' "ABCDEFGH" and "AB". On update, Cheptel and Departement are left as they are, while
            ' all four processing dates and NUMERO_CONTROLEUR are overwritten. A NULL date
            ' parameter clears the stored date. @SectCL is what lands in NUMERO_CONTROLEUR.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_ECHANGE" & vbNewLine &
                            "       @UL char(13)," & vbNewLine &
                            "       @DATE_CONTROLE varchar(10)," & vbNewLine &
                            "       @DATE_TRAIT_SIG varchar(10)," & vbNewLine &
                            "       @DATE_CHGT_LIST_PESEE varchar(10)," & vbNewLine &
                            "       @DATE_CHGT_LABO varchar(10)," & vbNewLine &
                            "       @DATE_ANALYSE_LABO varchar(10)," & vbNewLine &
                            "       @SectCL char(3)" & vbNewLine &
                            "AS" & vbNewLine &
                            "BEGIN" & vbNewLine &
                            vbNewLine &
                            "     -- Recheche si la clé primaire (NUMEUL + DATE_CONTROLE) existe" & vbNewLine &
                            "     DECLARE @NbLigne int;" & vbNewLine &
                            "     SET @NbLigne = (SELECT Count(*)" & vbNewLine &
                            "                    FROM belterex.CL_ECHANGE" & vbNewLine &
                            "                    WHERE ((NUMEUL=@UL) AND (DATE_CONTROLE=CONVERT(datetime, @DATE_CONTROLE, 102))));" & vbNewLine &
                            vbNewLine &
                            vbNewLine &
                            "     -- INSERT ou UPDATE en fonction de @NbLigne" & vbNewLine &
                            "     IF (@NbLigne=0)" & vbNewLine &
                            "       BEGIN" & vbNewLine &
                            "            INSERT INTO belterex.CL_ECHANGE" & vbNewLine &
                            "                   (NUMEUL," & vbNewLine &
                            "                    DATE_CONTROLE," & vbNewLine &
                            "                    DATE_TRAIT_SIG," & vbNewLine &
                            "                    DATE_CHGT_LIST_PESEE," & vbNewLine &
                            "                    DATE_CHGT_LABO," & vbNewLine &
                            "                    DATE_ANALYSE_LABO," & vbNewLine &
                            "                    NUMERO_CONTROLEUR," & vbNewLine &
                            "                    Cheptel," & vbNewLine &
                            "                    Departement)" & vbNewLine &
                            "            VALUES" & vbNewLine &
                            "                   (@UL," & vbNewLine &
                            "                    CONVERT(datetime, @DATE_CONTROLE, 102)," & vbNewLine &
                            "                    CONVERT(datetime, @DATE_TRAIT_SIG, 102)," & vbNewLine &
                            "                    CONVERT(datetime, @DATE_CHGT_LIST_PESEE, 102)," & vbNewLine &
                            "                    CONVERT(datetime, @DATE_CHGT_LABO, 102)," & vbNewLine &
                            "                    CONVERT(datetime, @DATE_ANALYSE_LABO, 102)," & vbNewLine &
                            "                    @SectCL," & vbNewLine &
                            "                    LEFT(@UL, 8)," & vbNewLine &
                            "                    LEFT(@UL, 2));" & vbNewLine &
                            "       END" & vbNewLine &
                            "     ELSE" & vbNewLine &
                            "       BEGIN" & vbNewLine &
                            "            UPDATE belterex.CL_ECHANGE" & vbNewLine &
                            "            SET    DATE_TRAIT_SIG=CONVERT(datetime, @DATE_TRAIT_SIG, 102)," & vbNewLine &
                            "                   DATE_CHGT_LIST_PESEE=CONVERT(datetime, @DATE_CHGT_LIST_PESEE, 102)," & vbNewLine &
                            "                   DATE_CHGT_LABO=CONVERT(datetime, @DATE_CHGT_LABO, 102)," & vbNewLine &
                            "                   DATE_ANALYSE_LABO=CONVERT(datetime, @DATE_ANALYSE_LABO, 102)," & vbNewLine &
                            "                   NUMERO_CONTROLEUR=@SectCL" & vbNewLine &
                            "            WHERE ((NUMEUL=@UL) AND (DATE_CONTROLE=CONVERT(datetime, @DATE_CONTROLE, 102)));" & vbNewLine &
                            "       END;" & vbNewLine &
                            vbNewLine &
                            "END")

        End Sub

#End Region 'Protected Methods

    End Class

End Namespace
