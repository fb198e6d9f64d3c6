Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Moves the schema from version 20 to 21. Order matters: both procedures altered here name
    ''' columns that the ALTER TABLE steps just before them add, and SQL Server checks the columns
    ''' of existing tables when a procedure is compiled.
    ''' </summary>
    Friend NotInheritable Class Version0020To0021Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so every instance is built the same way: the base class receives a
        ''' worker from BelterexDataWorker.NewInstance(), a new BelterexDataChecker, and the version
        ''' pair 20 and 21 named in the class summary.
        ''' </summary>
        Public Sub New()
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 20, 21)
        End Sub

        ''' <summary>
        ''' Builds the whole step list through the base class's Enqueue helpers, top to bottom with
        ''' no branches, so every run queues the same statements in the same order. There are four
        ''' groups. CL_INTER is dropped and rebuilt, with its two indexes and its insert procedure.
        ''' CL_UL gains its new columns and loses its fax columns before its insert procedure is
        ''' altered. The V_CL_REFLETS query procedure is recreated. CHS gains TDContratDet before
        ''' its insert procedure is altered. Each drop sits just before its matching create, and
        ''' each ALTER TABLE sits before the procedure that names its columns. Moving a call across
        ''' one of those pairs breaks the step that follows it.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' CL_INTER is rebuilt empty: dropping it discards every row it held, and nothing in
            ' this step copies them back. The drop comes first because CREATE TABLE fails when the
            ' name is taken.
            Me.EnqueueDropTable("belterex.CL_INTER", True)
            ' UL is the clustered primary key, so a second row with the same UL is rejected. The
            ' procedure below fills Cheptel with LEFT(@UL, 8) rather than taking it as a
            ' parameter, so with a 13-character UL the last 5 characters are left out of Cheptel.
            ' The char columns are space-padded: a 10-character UL is stored as 13 characters.
            ' French_CI_AS makes comparisons case-insensitive but accent-sensitive. The BELTEREX
            ' filegroup must exist in the database.
            Me.EnqueueWithInfo("CREATE TABLE [belterex].[CL_INTER] (" + Environment.NewLine +
                            "  [Adresse1] varchar(30) COLLATE French_CI_AS NULL," + Environment.NewLine +
                            "  [Adresse2] varchar(30) COLLATE French_CI_AS NULL," + Environment.NewLine +
                            "  [Adresse_Internet] varchar(50) COLLATE French_CI_AS NULL," + Environment.NewLine +
                            "  [Civilite] varchar(4) COLLATE French_CI_AS NULL," + Environment.NewLine +
                            "  [Code_postal] varchar(5) COLLATE French_CI_AS NULL," + Environment.NewLine +
                            "  [Commune] varchar(30) COLLATE French_CI_AS NULL," + Environment.NewLine +
                            "  [Fax] varchar(20) COLLATE French_CI_AS NULL," + Environment.NewLine +
                            "  [Nom] varchar(30) COLLATE French_CI_AS NULL," + Environment.NewLine +
                            "  [Telephone_1] varchar(20) COLLATE French_CI_AS NULL," + Environment.NewLine +
                            "  [Telephone_2] varchar(20) COLLATE French_CI_AS NULL," + Environment.NewLine +
                            "  [UL] char(13) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                            "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                            "  [Departement] char(2) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                            "  CONSTRAINT [CL_INTER_pk] PRIMARY KEY CLUSTERED ([UL])" + Environment.NewLine +
                            ")" + Environment.NewLine +
                            "ON [BELTEREX]")

            ' The INDEX filegroup must exist. ONLINE = OFF locks the table during the build, which
            ' costs little because the table was just created empty. DROP_EXISTING = OFF makes the
            ' statement fail if an index of this name exists, which the table drop above rules
            ' out.
            Me.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [CL_INTER_idx] ON [belterex].[CL_INTER]" + Environment.NewLine +
                "  ([Cheptel])" + Environment.NewLine +
                "WITH (" + Environment.NewLine +
                "  PAD_INDEX = OFF," + Environment.NewLine +
                "  DROP_EXISTING = OFF," + Environment.NewLine +
                "  STATISTICS_NORECOMPUTE = OFF," + Environment.NewLine +
                "  SORT_IN_TEMPDB = OFF," + Environment.NewLine +
                "  ONLINE = OFF," + Environment.NewLine +
                "  ALLOW_ROW_LOCKS = ON," + Environment.NewLine +
                "  ALLOW_PAGE_LOCKS = ON)" + Environment.NewLine +
                "ON [INDEX]")

            ' Same options and filegroup as CL_INTER_idx, on Departement. Departement comes from
            ' its own parameter and is not derived from UL.
            Me.EnqueueWithInfo("CREATE NONCLUSTERED INDEX [CL_INTER_idx2] ON [belterex].[CL_INTER]" + Environment.NewLine +
                "  ([Departement])" + Environment.NewLine +
                "WITH (" + Environment.NewLine +
                "  PAD_INDEX = OFF," + Environment.NewLine +
                "  DROP_EXISTING = OFF," + Environment.NewLine +
                "  STATISTICS_NORECOMPUTE = OFF," + Environment.NewLine +
                "  SORT_IN_TEMPDB = OFF," + Environment.NewLine +
                "  ONLINE = OFF," + Environment.NewLine +
                "  ALLOW_ROW_LOCKS = ON," + Environment.NewLine +
                "  ALLOW_PAGE_LOCKS = ON)" + Environment.NewLine +
                "ON [INDEX]")

            ' Dropped before the CREATE, which fails when the name is taken. Both must come after
            ' the table is created, since the INSERT names CL_INTER's columns.
            Me.EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_INTER", True)
            ' Inserts one CL_INTER row. A NULL @UL or @Departement violates NOT NULL, and a
            ' repeated @UL violates CL_INTER_pk; either way the INSERT fails and no row is
            ' written. @UL is char(13), so a shorter value arrives space-padded and LEFT(@UL, 8)
            ' always yields 8 characters: a 5-character UL gives its 5 characters plus 3 spaces as
            ' Cheptel. A value longer than a parameter's declared length is cut to that length
            ' when passed.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_INTER" + Environment.NewLine +
                "      @Adresse1 varchar(30)," + Environment.NewLine +
                "      @Adresse2 varchar(30)," + Environment.NewLine +
                "      @Adresse_Internet varchar(50)," + Environment.NewLine +
                "      @Civilite varchar(4)," + Environment.NewLine +
                "      @Code_postal varchar(5)," + Environment.NewLine +
                "      @Commune varchar(30)," + Environment.NewLine +
                "      @Fax varchar(20)," + Environment.NewLine +
                "      @Nom varchar(30)," + Environment.NewLine +
                "      @Telephone_1 varchar(20)," + Environment.NewLine +
                "      @Telephone_2 varchar(20)," + Environment.NewLine +
                "      @UL char(13)," + Environment.NewLine +
                "      @Departement varchar(2)" + Environment.NewLine +
                "AS" + Environment.NewLine +
                "BEGIN" + Environment.NewLine +
                Environment.NewLine +
                "     INSERT INTO belterex.CL_INTER" + Environment.NewLine +
                "           (Adresse1," + Environment.NewLine +
                "            Adresse2," + Environment.NewLine +
                "            Adresse_Internet," + Environment.NewLine +
                "            Civilite," + Environment.NewLine +
                "            Code_postal," + Environment.NewLine +
                "            Commune," + Environment.NewLine +
                "            Fax," + Environment.NewLine +
                "            Nom," + Environment.NewLine +
                "            Telephone_1," + Environment.NewLine +
                "            Telephone_2," + Environment.NewLine +
                "            UL," + Environment.NewLine +
                "            Cheptel," + Environment.NewLine +
                "            Departement)" + Environment.NewLine +
                "     VALUES" + Environment.NewLine +
                "           (@Adresse1," + Environment.NewLine +
                "            @Adresse2," + Environment.NewLine +
                "            @Adresse_Internet," + Environment.NewLine +
                "            @Civilite," + Environment.NewLine +
                "            @Code_postal," + Environment.NewLine +
                "            @Commune," + Environment.NewLine +
                "            @Fax," + Environment.NewLine +
                "            @Nom," + Environment.NewLine +
                "            @Telephone_1," + Environment.NewLine +
                "            @Telephone_2," + Environment.NewLine +
                "            @UL," + Environment.NewLine +
                "            LEFT(@UL, 8)," + Environment.NewLine +
                "            @Departement);" + Environment.NewLine +
                Environment.NewLine +
                "END")

            ' Every new column allows NULL, so the ALTER succeeds on a table that already has
            ' rows, and those rows get NULL in each new column. These columns must exist before
            ' sp_SPTBCH_V_CL_UL is altered below, since its INSERT names them.
            Me.EnqueueWithInfo("ALTER TABLE belterex.CL_UL" + Environment.NewLine +
                "ADD EditionFIVL varchar(1) NULL," + Environment.NewLine +
                "    LeucoFax1 varchar(20) NULL," + Environment.NewLine +
                "    LeucoFax2 varchar(20) NULL," + Environment.NewLine +
                "    LeucoMail1 varchar(100) NULL," + Environment.NewLine +
                "    LeucoMail2 varchar(100) NULL," + Environment.NewLine +
                "    LeucoSMS1 varchar(45) NULL," + Environment.NewLine +
                "    LeucoSMS2 varchar(45) NULL")

            ' Drops Fax1 along with whatever it held; nothing in this step copies it into
            ' LeucoFax1 or LeucoFax2. The drop fails if an index, constraint or schema-bound view
            ' still depends on the column.
            Me.EnqueueWithInfo("ALTER TABLE [belterex].[CL_UL]" + Environment.NewLine +
                "DROP COLUMN [Fax1]")

            ' Same as for Fax1. The altered sp_SPTBCH_V_CL_UL no longer names either fax column,
            ' so it compiles against the reduced table.
            Me.EnqueueWithInfo("ALTER TABLE [belterex].[CL_UL]" + Environment.NewLine +
                "DROP COLUMN [Fax2]")

            ' ALTER fails unless sp_SPTBCH_V_CL_UL already exists. None of its parameters has a
            ' default, so any call that leaves out one of the new EditionFIVL or Leuco arguments
            ' now fails. Cheptel is LEFT(@UL, 8). @UL is varchar(13) here, unlike the char(13) in
            ' sp_SPTBCH_V_CL_INTER, so a 5-character UL is not padded and LEFT returns only those
            ' 5 characters. TDaCes, TDaCrea and TDaValCLEF are read with style 102, yyyy.mm.dd.
            ' NULL stays NULL, and a string that cannot be read as a date raises a conversion
            ' error, so no row is inserted.
            Me.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_UL" + Environment.NewLine +
                "      @AdhCIA varchar(1)," + Environment.NewLine +
                "      @AdhCL varchar(1)," + Environment.NewLine +
                "      @AdhFil varchar(1)," + Environment.NewLine +
                "      @AdhGDS varchar(1)," + Environment.NewLine +
                "      @AdhUPRA1 varchar(2)," + Environment.NewLine +
                "      @AdhUPRA2 varchar(2)," + Environment.NewLine +
                "      @BorInf int," + Environment.NewLine +
                "      @BorSup int," + Environment.NewLine +
                "      @CodCLEF varchar(1)," + Environment.NewLine +
                "      @CodLaiterie varchar(2)," + Environment.NewLine +
                "      @CodNbTraiObSer char(1)," + Environment.NewLine +
                "      @CodPreRobTrai char(1)," + Environment.NewLine +
                "      @CodRespMesur char(1)," + Environment.NewLine +
                "      @CodTypAdh varchar(1)," + Environment.NewLine +
                "      @DoubleEch bit," + Environment.NewLine +
                "      @GrouAli varchar(2)," + Environment.NewLine +
                "      @GrouPro varchar(2)," + Environment.NewLine +
                "      @HeuTraiMat varchar(4)," + Environment.NewLine +
                "      @HeuTraiSoi varchar(4)," + Environment.NewLine +
                "      @LibGrou varchar(35)," + Environment.NewLine +
                "      @LibLaite varchar(35)," + Environment.NewLine +
                "      @LibTypAdh varchar(35)," + Environment.NewLine +
                "      @LibTypInstal varchar(35)," + Environment.NewLine +
                "      @LibZone varchar(35)," + Environment.NewLine +
                "      @NatureContrat varchar(1)," + Environment.NewLine +
                "      @NbPass int," + Environment.NewLine +
                "      @NbPostTrai int," + Environment.NewLine +
                "      @SectCL varchar(3)," + Environment.NewLine +
                "      @TDaCes varchar(10)," + Environment.NewLine +
                "      @TDaCrea varchar(10)," + Environment.NewLine +
                "      @TDaValCLEF varchar(10)," + Environment.NewLine +
                "      @TypInstal varchar(2)," + Environment.NewLine +
                "      @UL varchar(13)," + Environment.NewLine +
                "      @ZoneCL varchar(2)," + Environment.NewLine +
                "      @Departement varchar(2)," + Environment.NewLine +
                "      @Region varchar(3)," + Environment.NewLine +
                "      @LibRegion varchar(35)," + Environment.NewLine +
                "      @EditionFIVL varchar(1)," + Environment.NewLine +
                "      @LeucoFax1 varchar(20)," + Environment.NewLine +
                "      @LeucoFax2 varchar(20)," + Environment.NewLine +
                "      @LeucoMail1 varchar(100)," + Environment.NewLine +
                "      @LeucoMail2 varchar(100)," + Environment.NewLine +
                "      @LeucoSMS1 varchar(45)," + Environment.NewLine +
                "      @LeucoSMS2 varchar(45)" + Environment.NewLine +
                "AS" + Environment.NewLine +
                "BEGIN" + Environment.NewLine +
                Environment.NewLine +
                "     INSERT INTO belterex.CL_UL" + Environment.NewLine +
                "           (AdhCIA," + Environment.NewLine +
                "            AdhCL," + Environment.NewLine +
                "            AdhFil," + Environment.NewLine +
                "            AdhGDS," + Environment.NewLine +
                "            AdhUPRA1," + Environment.NewLine +
                "            AdhUPRA2," + Environment.NewLine +
                "            BorInf," + Environment.NewLine +
                "            BorSup," + Environment.NewLine +
                "            CodCLEF," + Environment.NewLine +
                "            CodLaiterie," + Environment.NewLine +
                "            CodNbTraiObSer," + Environment.NewLine +
                "            CodPreRobTrai," + Environment.NewLine +
                "            CodRespMesur," + Environment.NewLine +
                "            CodTypAdh," + Environment.NewLine +
                "            DoubleEch," + Environment.NewLine +
                "            GrouAli," + Environment.NewLine +
                "            GrouPro," + Environment.NewLine +
                "            HeuTraiMat," + Environment.NewLine +
                "            HeuTraiSoi," + Environment.NewLine +
                "            LibGrou," + Environment.NewLine +
                "            LibLaite," + Environment.NewLine +
                "            LibTypAdh," + Environment.NewLine +
                "            LibTypInstal," + Environment.NewLine +
                "            LibZone," + Environment.NewLine +
                "            NatureContrat," + Environment.NewLine +
                "            NbPass," + Environment.NewLine +
                "            NbPostTrai," + Environment.NewLine +
                "            SectCL ," + Environment.NewLine +
                "            TDaCes," + Environment.NewLine +
                "            TDaCrea," + Environment.NewLine +
                "            TDaValCLEF," + Environment.NewLine +
                "            TypInstal," + Environment.NewLine +
                "            UL," + Environment.NewLine +
                "            ZoneCL," + Environment.NewLine +
                "            Departement," + Environment.NewLine +
                "            Cheptel," + Environment.NewLine +
                "            Region," + Environment.NewLine +
                "            LibRegion," + Environment.NewLine +
                "            EditionFIVL," + Environment.NewLine +
                "            LeucoFax1," + Environment.NewLine +
                "            LeucoFax2," + Environment.NewLine +
                "            LeucoMail1," + Environment.NewLine +
                "            LeucoMail2," + Environment.NewLine +
                "            LeucoSMS1," + Environment.NewLine +
                "            LeucoSMS2)" + Environment.NewLine +
                "     VALUES" + Environment.NewLine +
                "           (@AdhCIA," + Environment.NewLine +
                "            @AdhCL," + Environment.NewLine +
                "            @AdhFil," + Environment.NewLine +
                "            @AdhGDS," + Environment.NewLine +
                "            @AdhUPRA1," + Environment.NewLine +
                "            @AdhUPRA2," + Environment.NewLine +
                "            @BorInf," + Environment.NewLine +
                "            @BorSup," + Environment.NewLine +
                "            @CodCLEF," + Environment.NewLine +
                "            @CodLaiterie," + Environment.NewLine +
                "            @CodNbTraiObSer," + Environment.NewLine +
                "            @CodPreRobTrai," + Environment.NewLine +
                "            @CodRespMesur," + Environment.NewLine +
                "            @CodTypAdh," + Environment.NewLine +
                "            @DoubleEch," + Environment.NewLine +
                "            @GrouAli," + Environment.NewLine +
                "            @GrouPro," + Environment.NewLine +
                "            @HeuTraiMat," + Environment.NewLine +
                "            @HeuTraiSoi," + Environment.NewLine +
                "            @LibGrou," + Environment.NewLine +
                "            @LibLaite," + Environment.NewLine +
                "            @LibTypAdh," + Environment.NewLine +
                "            @LibTypInstal," + Environment.NewLine +
                "            @LibZone," + Environment.NewLine +
                "            @NatureContrat," + Environment.NewLine +
                "            @NbPass," + Environment.NewLine +
                "            @NbPostTrai," + Environment.NewLine +
                "            @SectCL ," + Environment.NewLine +
                "            CONVERT(datetime, @TDaCes, 102)," + Environment.NewLine +
                "            CONVERT(datetime, @TDaCrea, 102)," + Environment.NewLine +
                "            CONVERT(datetime, @TDaValCLEF, 102)," + Environment.NewLine +
                "            @TypInstal," + Environment.NewLine +
                "            @UL," + Environment.NewLine +
                "            @ZoneCL," + Environment.NewLine +
                "            @Departement," + Environment.NewLine +
                "            LEFT(@UL, 8)," + Environment.NewLine +
                "            @Region," + Environment.NewLine +
                "            @LibRegion," + Environment.NewLine +
                "            @EditionFIVL," + Environment.NewLine +
                "            @LeucoFax1," + Environment.NewLine +
                "            @LeucoFax2," + Environment.NewLine +
                "            @LeucoMail1," + Environment.NewLine +
                "            @LeucoMail2," + Environment.NewLine +
                "            @LeucoSMS1," + Environment.NewLine +
                "            @LeucoSMS2)" + Environment.NewLine +
                Environment.NewLine +
                "END")

            ' Returns the V_CL_REFLETS rows of one Cheptel whose DaCtle lies between @DtDeb and
            ' @DtFin, both ends included, newest first; if @DtDeb is later than @DtFin, no rows
            ' come back. If DaCtle carries a time of day, a @DtFin at midnight leaves out later
            ' rows that day, so a control at 10:00 on that day is excluded. Rows whose Origine is
            ' NULL are excluded too, since NULL <> 'G' is not true.
            Me.EnqueueDropProcedure("belterex.sp_getcol_V_CL_REFLETS_CheptelIntervalle_HorsGenere", True)
            ' Both filters need non-NULL parameters: a NULL @Cheptel matches nothing because
            ' Cheptel=NULL is never true, and a NULL @DtDeb or @DtFin makes BETWEEN unknown, so no
            ' rows come back. @Cheptel is char(8), the same length as LEFT(@UL, 8) in the insert
            ' procedures, so a longer value is cut to 8 characters when passed. A shorter value is
            ' space-padded, and trailing spaces are ignored by =, so it still matches. SELECT *
            ' returns whatever columns V_CL_REFLETS has. Rows with the same DaCtle come back in no
            ' fixed order among themselves.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_V_CL_REFLETS_CheptelIntervalle_HorsGenere" + Environment.NewLine +
                "       @Cheptel char(8)," + Environment.NewLine +
                "       @DtDeb datetime," + Environment.NewLine +
                "       @DtFin datetime" + Environment.NewLine +
                "AS" + Environment.NewLine +
                "BEGIN" + Environment.NewLine +
                Environment.NewLine +
                "     SELECT * FROM belterex.V_CL_REFLETS" + Environment.NewLine +
                "     WHERE (Cheptel=@Cheptel) AND (DaCtle BETWEEN @DtDeb AND @DtFin)" + Environment.NewLine +
                "           AND (Origine<>'G')" + Environment.NewLine +
                "     ORDER BY DaCtle DESC;" + Environment.NewLine + Environment.NewLine +
                "END")

            ' The new column is nullable, so existing CHS rows get NULL and the ALTER succeeds on
            ' a populated table. It must come before the ALTER PROCEDURE below, whose INSERT names
            ' TDContratDet.
            Me.Enqueue("ALTER TABLE belterex.CHS ADD TDContratDet datetime NULL;")

            ' ALTER fails unless sp_SPTBCH_V_CHS already exists. With no parameter defaults, every
            ' caller must now pass @TDContratDet. It arrives as varchar(10) and is read with style
            ' 102 like the other date strings; yyyy.mm.dd fits those 10 characters exactly, and
            ' NULL gives a NULL TDContratDet. Cheptel and CpCheptel are separate parameters here
            ' and are not derived from UL.
            Me.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CHS" + Environment.NewLine +
                "       @CpCheptel char(2)," + Environment.NewLine +
                "       @Cheptel char(8)," + Environment.NewLine +
                "       @AdhCCBV bit," + Environment.NewLine +
                "       @AdhFil bit," + Environment.NewLine +
                "       @AdhCIA bit," + Environment.NewLine +
                "       @AdhGDS bit," + Environment.NewLine +
                "       @AtelEngr bit," + Environment.NewLine +
                "       @ProdComm bit," + Environment.NewLine +
                "       @ProdEmb bit," + Environment.NewLine +
                "       @GenVia bit," + Environment.NewLine +
                "       @GenLai bit," + Environment.NewLine +
                "       @ProdRepro bit," + Environment.NewLine +
                "       @NaisEngr bit," + Environment.NewLine +
                "       @VacLai bit," + Environment.NewLine +
                "       @VeauSSMer bit," + Environment.NewLine +
                "       @VeauSev bit," + Environment.NewLine +
                "       @Upra1 nvarchar(2)," + Environment.NewLine +
                "       @RespIden bit," + Environment.NewLine +
                "       @CaprinLai bit," + Environment.NewLine +
                "       @CaprinVia bit," + Environment.NewLine +
                "       @Chevaux bit," + Environment.NewLine +
                "       @AviCuni bit," + Environment.NewLine +
                "       @Apicult bit," + Environment.NewLine +
                "       @Piscicult bit," + Environment.NewLine +
                "       @TDFin nvarchar(30)," + Environment.NewLine +
                "       @TDCrea nvarchar(30)," + Environment.NewLine +
                "       @FlagDAB bit," + Environment.NewLine +
                "       @Habilit bit," + Environment.NewLine +
                "       @AdhCL bit," + Environment.NewLine +
                "       @NumComp int," + Environment.NewLine +
                "       @OvinLai bit," + Environment.NewLine +
                "       @OvinVia bit," + Environment.NewLine +
                "       @PorcEngr bit," + Environment.NewLine +
                "       @PorcNaisEng bit," + Environment.NewLine +
                "       @PorcNais bit," + Environment.NewLine +
                "       @VeauBouc bit," + Environment.NewLine +
                "       @NaisBrout bit," + Environment.NewLine +
                "       @NumVeto nvarchar(6)," + Environment.NewLine +
                "       @Agenthabit nvarchar(8)," + Environment.NewLine +
                "       @AgentVisite nvarchar(8)," + Environment.NewLine +
                "       @Clerib nvarchar(2)," + Environment.NewLine +
                "       @Banque nvarchar(5)," + Environment.NewLine +
                "       @Guichet nvarchar(5)," + Environment.NewLine +
                "       @NoCompte nvarchar(11)," + Environment.NewLine +
                "       @DerNumFolEdi int," + Environment.NewLine +
                "       @DerNumFolSai int," + Environment.NewLine +
                "       @TDaAniLivBov nvarchar(10)," + Environment.NewLine +
                "       @TDaDerEdiLivBov nvarchar(10)," + Environment.NewLine +
                "       @CodEdiRecap bit," + Environment.NewLine +
                "       @TypeRecap char(1)," + Environment.NewLine +
                "       @TDaAniListe  nvarchar(10)," + Environment.NewLine +
                "       @TDaDerEdiListe nvarchar(10)," + Environment.NewLine +
                "       @IndMarq nvarchar(7)," + Environment.NewLine +
                "       @LambX nvarchar(10)," + Environment.NewLine +
                "       @LambY nvarchar(10)," + Environment.NewLine +
                "       @LambRef nvarchar(10)," + Environment.NewLine +
                "       @TypExp char(2)," + Environment.NewLine +
                "       @GrpV nvarchar(2)," + Environment.NewLine +
                "       @MdpNet nvarchar(15)," + Environment.NewLine +
                "       @BovPens bit," + Environment.NewLine +
                "       @GerBovLait bit," + Environment.NewLine +
                "       @GerBovVian bit," + Environment.NewLine +
                "       @GerBovEngr bit," + Environment.NewLine +
                "       @GerBovRepr bit," + Environment.NewLine +
                "       @GerBovComm bit," + Environment.NewLine +
                "       @GerBovVeauSev bit," + Environment.NewLine +
                "       @GerBovVeauBou bit," + Environment.NewLine +
                "       @GerBovPens bit," + Environment.NewLine +
                "       @GerPorEngr bit," + Environment.NewLine +
                "       @GerPorNais bit," + Environment.NewLine +
                "       @GerCaprin bit," + Environment.NewLine +
                "       @GerOvin bit," + Environment.NewLine +
                "       @GerChevaux bit," + Environment.NewLine +
                "       @GerAviCuni bit," + Environment.NewLine +
                "       @GerApiCult bit," + Environment.NewLine +
                "       @GerPiscicult bit," + Environment.NewLine +
                "       @TDContratDet varchar(10)" + Environment.NewLine +
                "AS" + Environment.NewLine +
                "BEGIN" + Environment.NewLine +
                Environment.NewLine +
                "     INSERT INTO belterex.CHS" + Environment.NewLine +
                "         (CpCheptel," + Environment.NewLine +
                "          Cheptel," + Environment.NewLine +
                "          AdhCCBV," + Environment.NewLine +
                "          AdhFil," + Environment.NewLine +
                "          AdhCIA," + Environment.NewLine +
                "          AdhGDS," + Environment.NewLine +
                "          AtelEngr," + Environment.NewLine +
                "          ProdComm," + Environment.NewLine +
                "          ProdEmb," + Environment.NewLine +
                "          GenVia," + Environment.NewLine +
                "          GenLai," + Environment.NewLine +
                "          ProdRepro," + Environment.NewLine +
                "          NaisEngr," + Environment.NewLine +
                "          VacLai," + Environment.NewLine +
                "          VeauSSMer," + Environment.NewLine +
                "          VeauSev," + Environment.NewLine +
                "          Upra1," + Environment.NewLine +
                "          RespIden," + Environment.NewLine +
                "          CaprinLai," + Environment.NewLine +
                "          CaprinVia," + Environment.NewLine +
                "          Chevaux," + Environment.NewLine +
                "          AviCuni," + Environment.NewLine +
                "          Apicult," + Environment.NewLine +
                "          Piscicult," + Environment.NewLine +
                "          TDFin," + Environment.NewLine +
                "          TDCrea," + Environment.NewLine +
                "          FlagDAB," + Environment.NewLine +
                "          Habilit," + Environment.NewLine +
                "          AdhCL," + Environment.NewLine +
                "          NumComp," + Environment.NewLine +
                "          OvinLai," + Environment.NewLine +
                "          OvinVia," + Environment.NewLine +
                "          PorcEngr," + Environment.NewLine +
                "          PorcNaisEng," + Environment.NewLine +
                "          PorcNais," + Environment.NewLine +
                "          VeauBouc," + Environment.NewLine +
                "          NaisBrout," + Environment.NewLine +
                "          NumVeto," + Environment.NewLine +
                "          Agenthabit," + Environment.NewLine +
                "          AgentVisite," + Environment.NewLine +
                "          Clerib," + Environment.NewLine +
                "          Banque," + Environment.NewLine +
                "          Guichet," + Environment.NewLine +
                "          NoCompte," + Environment.NewLine +
                "          DerNumFolEdi," + Environment.NewLine +
                "          DerNumFolSai," + Environment.NewLine +
                "          TDaAniLivBov," + Environment.NewLine +
                "          TDaDerEdiLivBov," + Environment.NewLine +
                "          CodEdiRecap," + Environment.NewLine +
                "          TypeRecap," + Environment.NewLine +
                "          TDaAniListe," + Environment.NewLine +
                "          TDaDerEdiListe," + Environment.NewLine +
                "          IndMarq," + Environment.NewLine +
                "          LambX," + Environment.NewLine +
                "          LambY," + Environment.NewLine +
                "          LambRef," + Environment.NewLine +
                "          TypExp," + Environment.NewLine +
                "          GrpV," + Environment.NewLine +
                "          MdpNet," + Environment.NewLine +
                "          BovPens," + Environment.NewLine +
                "          TDContratDet)" + Environment.NewLine +
                "     VALUES" + Environment.NewLine +
                "         (@CpCheptel," + Environment.NewLine +
                "          @Cheptel," + Environment.NewLine +
                "          @AdhCCBV," + Environment.NewLine +
                "          @AdhFil," + Environment.NewLine +
                "          @AdhCIA," + Environment.NewLine +
                "          @AdhGDS," + Environment.NewLine +
                "          @AtelEngr," + Environment.NewLine +
                "          @ProdComm," + Environment.NewLine +
                "          @ProdEmb," + Environment.NewLine +
                "          @GenVia," + Environment.NewLine +
                "          @GenLai," + Environment.NewLine +
                "          @ProdRepro," + Environment.NewLine +
                "          @NaisEngr," + Environment.NewLine +
                "          @VacLai," + Environment.NewLine +
                "          @VeauSSMer," + Environment.NewLine +
                "          @VeauSev," + Environment.NewLine +
                "          @Upra1," + Environment.NewLine +
                "          @RespIden," + Environment.NewLine +
                "          @CaprinLai," + Environment.NewLine +
                "          @CaprinVia," + Environment.NewLine +
                "          @Chevaux," + Environment.NewLine +
                "          @AviCuni," + Environment.NewLine +
                "          @Apicult," + Environment.NewLine +
                "          @Piscicult," + Environment.NewLine +
                "          CONVERT(datetime, @TDFin, 102)," + Environment.NewLine +
                "          CONVERT(datetime, @TDCrea, 102)," + Environment.NewLine +
                "          @FlagDAB," + Environment.NewLine +
                "          @Habilit," + Environment.NewLine +
                "          @AdhCL," + Environment.NewLine +
                "          @NumComp," + Environment.NewLine +
                "          @OvinLai," + Environment.NewLine +
                "          @OvinVia," + Environment.NewLine +
                "          @PorcEngr," + Environment.NewLine +
                "          @PorcNaisEng," + Environment.NewLine +
                "          @PorcNais," + Environment.NewLine +
                "          @VeauBouc," + Environment.NewLine +
                "          @NaisBrout," + Environment.NewLine +
                "          @NumVeto," + Environment.NewLine +
                "          @Agenthabit," + Environment.NewLine +
                "          @AgentVisite," + Environment.NewLine +
                "          @Clerib," + Environment.NewLine +
                "          @Banque," + Environment.NewLine +
                "          @Guichet," + Environment.NewLine +
                "          @NoCompte," + Environment.NewLine +
                "          @DerNumFolEdi," + Environment.NewLine +
                "          @DerNumFolSai," + Environment.NewLine +
                "          CONVERT(datetime, @TDaAniLivBov, 102)," + Environment.NewLine +
                "          CONVERT(datetime, @TDaDerEdiLivBov, 102)," + Environment.NewLine +
                "          @CodEdiRecap," + Environment.NewLine +
                "          @TypeRecap," + Environment.NewLine +
                "          CONVERT(datetime, @TDaAniListe, 102)," + Environment.NewLine +
                "          CONVERT(datetime, @TDaDerEdiListe, 102)," + Environment.NewLine +
                "          @IndMarq," + Environment.NewLine +
                "          @LambX," + Environment.NewLine +
                "          @LambY," + Environment.NewLine +
                "          @LambRef," + Environment.NewLine +
                "          @TypExp," + Environment.NewLine +
                "          @GrpV," + Environment.NewLine +
                "          @MdpNet," + Environment.NewLine +
                "          @BovPens," + Environment.NewLine +
                "          CONVERT(datetime, @TDContratDet, 102));" + Environment.NewLine +
                Environment.NewLine +
                "END")

        End Sub

    End Class

End Namespace
