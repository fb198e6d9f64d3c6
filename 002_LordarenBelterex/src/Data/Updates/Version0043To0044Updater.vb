Option Explicit On
Option Infer Off
Option Strict On

Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Schema upgrade step from version 43 to 44. FillSqlCommands queues every change, and most
    ''' steps depend on earlier ones: the columns must exist before the index and procedures that
    ''' name them, and NULLs must be cleared before a column becomes NOT NULL. Reordering the queue
    ''' can make the upgrade fail partway.
    ''' </summary>
    Friend NotInheritable Class Version0043To0044Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' The base class receives the worker, the checker and the two schema versions this step
        ''' goes from and to, 43 and 44.
        ''' </summary>
        Public Sub New()
            ' Visual Basic requires MyBase.New to be the first statement of a constructor, so the
            ' worker and the checker are created inline as arguments rather than in earlier local
            ' statements. Each Version0043To0044Updater that is constructed gets its own new
            ' BelterexDataChecker. The two integers are passed by position, so their order decides
            ' which one the base class receives as the starting version and which as the resulting
            ' version.
            MyBase.New(
                BelterexDataWorker.NewInstance(),
                New BelterexDataChecker,
                43,
                44)
        End Sub

        ''' <summary>
        ''' Queues the SQL for this upgrade in the order written. The procedure bodies are built by
        ''' concatenating lines with Environment.NewLine, so each ALTER or CREATE is sent as one
        ''' complete statement.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Both exit columns are added first because the index and sp_SPTBCH_V_RVG_BOVIDE below
            ' refer to them. SQL Server rejects an INSERT into an existing table that names a
            ' column the table does not have, so the procedure would not compile without them.
            EnqueueCreateColumn("belterex", "RVG_BOVIDE", "DAFIVI", "datetime", True)
            ' Each new column has the same type as its procedure parameter: datetime for @DAFIVI
            ' and varchar(1) for @QUFIVI. This means the INSERT in sp_SPTBCH_V_RVG_BOVIDE needs no
            ' conversion for them. A string longer than one character passed to @QUFIVI is cut to
            ' its first character when the parameter is bound, so 'XY' is stored as 'X'. Widening
            ' QUFIVI later therefore also requires widening the parameter in the procedure.
            EnqueueCreateColumn("belterex", "RVG_BOVIDE", "QUFIVI", "varchar(1)", True)
            ' Composite index with DAFIVI as the leading key. It can serve lookups that filter on
            ' DAFIVI alone or on DAFIVI and QUFIVI, but not on QUFIVI alone. It has to come after
            ' both columns are created.
            EnqueueCreateIndex("belterex.RVG_BOVIDE", "RVG_BOVIDE_idx6", "DAFIVI, QUFIVI", "INDEX")
            ' ALTER PROCEDURE replaces the whole definition, so this parameter list is the
            ' complete new signature. None of the parameters has a default, which means every
            ' caller must now also pass @DAFIVI and @QUFIVI, even as NULL, or the call fails.
            ' RTRIM removes only trailing spaces from NUNATI, NUMEIP and NUPEIP; for example 'AB12
            ' ' is stored as 'AB12', while leading spaces are kept. The column list and the VALUES
            ' list are matched by position, so an added column needs its value at the same
            ' position in both lists.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_RVG_BOVIDE" & Environment.NewLine &
                "       @COPAIP char(2)," & Environment.NewLine &
                "       @NUNATI varchar(12)," & Environment.NewLine &
                "       @CORABO char(2)," & Environment.NewLine &
                "       @DANACV varchar(1)," & Environment.NewLine &
                "       @CODEST varchar(1)," & Environment.NewLine &
                "       @COORPC varchar(4)," & Environment.NewLine &
                "       @SEXBOV char(1)," & Environment.NewLine &
                "       @NOBOVI varchar(10)," & Environment.NewLine &
                "       @DANAIS datetime," & Environment.NewLine &
                "       @COPCNA varchar(2)," & Environment.NewLine &
                "       @NUCHNA varchar(12)," & Environment.NewLine &
                "       @PONAIS smallint," & Environment.NewLine &
                "       @DAPCNA datetime," & Environment.NewLine &
                "       @PRCHNA varchar(1)," & Environment.NewLine &
                "       @TYRAME varchar(2)," & Environment.NewLine &
                "       @TYRAPE varchar(2)," & Environment.NewLine &
                "       @TYRASU varchar(2)," & Environment.NewLine &
                "       @CONAIS varchar(1)," & Environment.NewLine &
                "       @NUTRAV varchar(4)," & Environment.NewLine &
                "       @TYPROD varchar(1)," & Environment.NewLine &
                "       @DCRE datetime," & Environment.NewLine &
                "       @DMAJ datetime," & Environment.NewLine &
                "       @COOC char(4)," & Environment.NewLine &
                "       @COSI char(1)," & Environment.NewLine &
                "       @COSU char(1)," & Environment.NewLine &
                "       @COPAMI varchar(2)," & Environment.NewLine &
                "       @NUMEIP varchar(12)," & Environment.NewLine &
                "       @COPAPI varchar(2)," & Environment.NewLine &
                "       @NUPEIP varchar(12)," & Environment.NewLine &
                "       @INDITE varchar(1)," & Environment.NewLine &
                "       @DAFIVI datetime," & Environment.NewLine &
                "       @QUFIVI varchar(1)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
                "  INSERT INTO belterex.RVG_BOVIDE" & Environment.NewLine &
                "         (COPAIP," & Environment.NewLine &
                "          NUNATI," & Environment.NewLine &
                "          CORABO," & Environment.NewLine &
                "          DANACV," & Environment.NewLine &
                "          CODEST," & Environment.NewLine &
                "          COORPC," & Environment.NewLine &
                "          SEXBOV," & Environment.NewLine &
                "          NOBOVI," & Environment.NewLine &
                "          DANAIS," & Environment.NewLine &
                "          COPCNA," & Environment.NewLine &
                "          NUCHNA," & Environment.NewLine &
                "          PONAIS," & Environment.NewLine &
                "          DAPCNA," & Environment.NewLine &
                "          PRCHNA," & Environment.NewLine &
                "          TYRAME," & Environment.NewLine &
                "          TYRAPE," & Environment.NewLine &
                "          TYRASU," & Environment.NewLine &
                "          CONAIS," & Environment.NewLine &
                "          NUTRAV," & Environment.NewLine &
                "          TYPROD," & Environment.NewLine &
                "          DCRE," & Environment.NewLine &
                "          DMAJ," & Environment.NewLine &
                "          COOC," & Environment.NewLine &
                "          COSI," & Environment.NewLine &
                "          COSU," & Environment.NewLine &
                "          COPAMI," & Environment.NewLine &
                "          NUMEIP," & Environment.NewLine &
                "          COPAPI," & Environment.NewLine &
                "          NUPEIP," & Environment.NewLine &
                "          INDITE," & Environment.NewLine &
                "          DAFIVI," & Environment.NewLine &
                "          QUFIVI)" & Environment.NewLine &
                "  VALUES" & Environment.NewLine &
                "         (@COPAIP," & Environment.NewLine &
                "          RTRIM(@NUNATI)," & Environment.NewLine &
                "          @CORABO," & Environment.NewLine &
                "          @DANACV," & Environment.NewLine &
                "          @CODEST," & Environment.NewLine &
                "          @COORPC," & Environment.NewLine &
                "          @SEXBOV," & Environment.NewLine &
                "          @NOBOVI," & Environment.NewLine &
                "          @DANAIS," & Environment.NewLine &
                "          @COPCNA," & Environment.NewLine &
                "          @NUCHNA," & Environment.NewLine &
                "          @PONAIS," & Environment.NewLine &
                "          @DAPCNA," & Environment.NewLine &
                "          @PRCHNA," & Environment.NewLine &
                "          @TYRAME," & Environment.NewLine &
                "          @TYRAPE," & Environment.NewLine &
                "          @TYRASU," & Environment.NewLine &
                "          @CONAIS," & Environment.NewLine &
                "          @NUTRAV," & Environment.NewLine &
                "          @TYPROD," & Environment.NewLine &
                "          @DCRE," & Environment.NewLine &
                "          @DMAJ," & Environment.NewLine &
                "          @COOC," & Environment.NewLine &
                "          @COSI," & Environment.NewLine &
                "          @COSU," & Environment.NewLine &
                "          @COPAMI," & Environment.NewLine &
                "          RTRIM(@NUMEIP)," & Environment.NewLine &
                "          @COPAPI," & Environment.NewLine &
                "          RTRIM(@NUPEIP)," & Environment.NewLine &
                "          @INDITE," & Environment.NewLine &
                "          @DAFIVI," & Environment.NewLine &
                "          @QUFIVI);" & Environment.NewLine & Environment.NewLine &
                "END")

            ' Counts, for each COPACH and NUCHEP pair, the RVG_CHESTU rows whose DAFIST is NULL.
            ' For example, three rows for one pair with DAFIST set on one of them give NbAdhesion
            ' = 2. A pair whose rows all have DAFIST set produces no row at all, not a row with 0.
            ' WITH SCHEMABINDING requires the schema-qualified table name and explicit columns.
            ' While the view exists, it also blocks changes to RVG_CHESTU that would affect
            ' COPACH, NUCHEP or DAFIST. CREATE VIEW must be alone in its batch and fails if the
            ' view already exists, so this statement is queued on its own.
            EnqueueWithInfo("CREATE VIEW belterex.V_RVG_ADH_OS" & Environment.NewLine &
                "WITH SCHEMABINDING" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "  SELECT COPACH, NUCHEP, COUNT(*) AS NbAdhesion" & Environment.NewLine &
                "  FROM belterex.RVG_CHESTU" & Environment.NewLine &
                "  WHERE (DAFIST Is Null)" & Environment.NewLine &
                "  GROUP BY COPACH, NUCHEP;")

            ' The three UPDATEs must run before the ALTER COLUMN statements below. Changing a
            ' column to NOT NULL fails if any existing row still holds NULL in it.
            Enqueue("UPDATE belterex.CL_UL SET AdhCIA=0 WHERE AdhCIA IS NULL;")
            ' The statement touches only rows where CodCLEF is NULL, so non-NULL values are left
            ' as they are and are converted by the ALTER COLUMN to bit further down. If no row
            ' holds NULL, or the table is empty, the UPDATE affects zero rows and the ALTER still
            ' proceeds. Each column has its own UPDATE, so a NULL in one column is replaced even
            ' when the other two columns of that row already have values.
            Enqueue("UPDATE belterex.CL_UL SET CodCLEF=0 WHERE CodCLEF IS NULL;")
            ' The 0 written here is the same value that sp_SPTBCH_V_CL_UL now puts in place of a
            ' NULL @NePasFacturer, so existing rows and newly inserted rows share one default.
            ' That procedure declares @NePasFacturer as int, while the column becomes bit below.
            ' SQL Server stores any nonzero int in a bit column as 1, so a caller passing 2 gets
            ' 1, and 0 stays 0.
            Enqueue("UPDATE belterex.CL_UL SET NePasFacturer=0 WHERE NePasFacturer IS NULL;")
            ' Each ALTER succeeds only if the matching UPDATE above has run first. After this
            ' change, an INSERT that supplies NULL for AdhCIA, CodCLEF or NePasFacturer is
            ' rejected. That is why sp_SPTBCH_V_CL_UL replaces a NULL parameter with 0 before
            ' inserting.
            Enqueue("ALTER TABLE belterex.CL_UL ALTER COLUMN AdhCIA bit NOT NULL;")
            ' @CodCLEF and @AdhCIA are varchar(1) in sp_SPTBCH_V_CL_UL, so once these columns are
            ' bit, every insert converts a one-character string to bit. '1' gives 1 and '0' gives
            ' 0, while a letter such as 'X' raises a conversion error and aborts the INSERT. The
            ' procedure assigns 0 to a NULL varchar parameter, which becomes '0' and then converts
            ' cleanly to 0.
            Enqueue("ALTER TABLE belterex.CL_UL ALTER COLUMN CodCLEF bit NOT NULL;")
            ' ALTER COLUMN restates the whole column definition, so after these three statements
            ' each column is bit and rejects NULL. Callers that still pass NULL for AdhCIA,
            ' CodCLEF or NePasFacturer keep working only because of the IF … IS NULL lines in
            ' sp_SPTBCH_V_CL_UL. Removing one of those lines would make such calls fail with a NOT
            ' NULL violation.
            Enqueue("ALTER TABLE belterex.CL_UL ALTER COLUMN NePasFacturer bit NOT NULL;")
            ' Dagents has to exist before sp_SPTBCH_V_CL_UL is altered below, because that
            ' procedure inserts into it. The procedure maps a NULL @Dagents to the same 0 value
            ' passed here.
            EnqueueCreateColumn("belterex", "CL_UL", "Dagents", "bit", True, False, "0")

            ' No parameter has a default, so callers must pass every one of them, now including
            ' @Dagents. Only @AdhCIA, @CodCLEF, @NePasFacturer and @Dagents are replaced by 0 when
            ' NULL. The four T-date strings go through CONVERT style 102, which reads yyyy.mm.dd.
            ' A NULL stays NULL, and an unparseable string aborts the INSERT. @UL is varchar(13)
            ' here, so it is not padded: 'AB12345' gives Departement 'AB' and Cheptel 'AB12345'.
            ' Departement precedes Cheptel in both lists, the reverse of the REFLET procedures.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_UL" & Environment.NewLine &
                "      @AdhCIA varchar(1)," & Environment.NewLine &
                "      @AdhCL varchar(1)," & Environment.NewLine &
                "      @AdhFil varchar(1)," & Environment.NewLine &
                "      @AdhGDS varchar(1)," & Environment.NewLine &
                "      @BorInf int," & Environment.NewLine &
                "      @BorSup int," & Environment.NewLine &
                "      @CodCLEF varchar(1)," & Environment.NewLine &
                "      @CodLaiterie varchar(2)," & Environment.NewLine &
                "      @CodNbTraiObSer char(1)," & Environment.NewLine &
                "      @CodPreRobTrai char(1)," & Environment.NewLine &
                "      @CodRespMesur char(1)," & Environment.NewLine &
                "      @CodTypAdh varchar(1)," & Environment.NewLine &
                "      @DoubleEch bit," & Environment.NewLine &
                "      @GrouAli varchar(2)," & Environment.NewLine &
                "      @GrouPro varchar(2)," & Environment.NewLine &
                "      @HeuTraiMat varchar(4)," & Environment.NewLine &
                "      @HeuTraiSoi varchar(4)," & Environment.NewLine &
                "      @LibGrou varchar(35)," & Environment.NewLine &
                "      @LibLaite varchar(35)," & Environment.NewLine &
                "      @LibTypAdh varchar(35)," & Environment.NewLine &
                "      @LibTypInstal varchar(35)," & Environment.NewLine &
                "      @LibZone varchar(35)," & Environment.NewLine &
                "      @NatureContrat varchar(1)," & Environment.NewLine &
                "      @NbPass int," & Environment.NewLine &
                "      @NbPostTrai int," & Environment.NewLine &
                "      @SectCL varchar(3)," & Environment.NewLine &
                "      @TDaCes varchar(10)," & Environment.NewLine &
                "      @TDaCrea varchar(10)," & Environment.NewLine &
                "      @TDaValCLEF varchar(10)," & Environment.NewLine &
                "      @TypInstal varchar(2)," & Environment.NewLine &
                "      @UL varchar(13)," & Environment.NewLine &
                "      @ZoneCL varchar(2)," & Environment.NewLine &
                "      @Region varchar(3)," & Environment.NewLine &
                "      @LibRegion varchar(35)," & Environment.NewLine &
                "      @EditionFIVL varchar(1)," & Environment.NewLine &
                "      @LeucoFax1 varchar(20)," & Environment.NewLine &
                "      @LeucoFax2 varchar(20)," & Environment.NewLine &
                "      @LeucoMail1 varchar(100)," & Environment.NewLine &
                "      @LeucoMail2 varchar(100)," & Environment.NewLine &
                "      @LeucoSMS1 varchar(45)," & Environment.NewLine &
                "      @LeucoSMS2 varchar(45)," & Environment.NewLine &
                "      @TDaValRobot varchar(10)," & Environment.NewLine &
                "      @NePasFacturer int," & Environment.NewLine &
                "      @NumClient varchar(15)," & Environment.NewLine &
                "      @Dagents int" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
                "     IF (@AdhCIA IS NULL) SET @AdhCIA=0;" & Environment.NewLine &
                "     IF (@CodCLEF IS NULL) SET @CodCLEF=0;" & Environment.NewLine &
                "     IF (@NePasFacturer IS NULL) SET @NePasFacturer=0;" & Environment.NewLine &
                "     IF (@Dagents IS NULL) SET @Dagents=0;" & Environment.NewLine & Environment.NewLine &
                "     INSERT INTO belterex.CL_UL" & Environment.NewLine &
                "           (AdhCIA," & Environment.NewLine &
                "            AdhCL," & Environment.NewLine &
                "            AdhFil," & Environment.NewLine &
                "            AdhGDS," & Environment.NewLine &
                "            BorInf," & Environment.NewLine &
                "            BorSup," & Environment.NewLine &
                "            CodCLEF," & Environment.NewLine &
                "            CodLaiterie," & Environment.NewLine &
                "            CodNbTraiObSer," & Environment.NewLine &
                "            CodPreRobTrai," & Environment.NewLine &
                "            CodRespMesur," & Environment.NewLine &
                "            CodTypAdh," & Environment.NewLine &
                "            DoubleEch," & Environment.NewLine &
                "            GrouAli," & Environment.NewLine &
                "            GrouPro," & Environment.NewLine &
                "            HeuTraiMat," & Environment.NewLine &
                "            HeuTraiSoi," & Environment.NewLine &
                "            LibGrou," & Environment.NewLine &
                "            LibLaite," & Environment.NewLine &
                "            LibTypAdh," & Environment.NewLine &
                "            LibTypInstal," & Environment.NewLine &
                "            LibZone," & Environment.NewLine &
                "            NatureContrat," & Environment.NewLine &
                "            NbPass," & Environment.NewLine &
                "            NbPostTrai," & Environment.NewLine &
                "            SectCL ," & Environment.NewLine &
                "            TDaCes," & Environment.NewLine &
                "            TDaCrea," & Environment.NewLine &
                "            TDaValCLEF," & Environment.NewLine &
                "            TypInstal," & Environment.NewLine &
                "            UL," & Environment.NewLine &
                "            ZoneCL," & Environment.NewLine &
                "            Departement," & Environment.NewLine &
                "            Cheptel," & Environment.NewLine &
                "            Region," & Environment.NewLine &
                "            LibRegion," & Environment.NewLine &
                "            EditionFIVL," & Environment.NewLine &
                "            LeucoFax1," & Environment.NewLine &
                "            LeucoFax2," & Environment.NewLine &
                "            LeucoMail1," & Environment.NewLine &
                "            LeucoMail2," & Environment.NewLine &
                "            LeucoSMS1," & Environment.NewLine &
                "            LeucoSMS2," & Environment.NewLine &
                "            TDaValRobot," & Environment.NewLine &
                "            NePasFacturer," & Environment.NewLine &
                "            NumClient," & Environment.NewLine &
                "            Dagents)" & Environment.NewLine &
                "     VALUES" & Environment.NewLine &
                "           (@AdhCIA," & Environment.NewLine &
                "            @AdhCL," & Environment.NewLine &
                "            @AdhFil," & Environment.NewLine &
                "            @AdhGDS," & Environment.NewLine &
                "            @BorInf," & Environment.NewLine &
                "            @BorSup," & Environment.NewLine &
                "            @CodCLEF," & Environment.NewLine &
                "            @CodLaiterie," & Environment.NewLine &
                "            @CodNbTraiObSer," & Environment.NewLine &
                "            @CodPreRobTrai," & Environment.NewLine &
                "            @CodRespMesur," & Environment.NewLine &
                "            @CodTypAdh," & Environment.NewLine &
                "            @DoubleEch," & Environment.NewLine &
                "            @GrouAli," & Environment.NewLine &
                "            @GrouPro," & Environment.NewLine &
                "            @HeuTraiMat," & Environment.NewLine &
                "            @HeuTraiSoi," & Environment.NewLine &
                "            @LibGrou," & Environment.NewLine &
                "            @LibLaite," & Environment.NewLine &
                "            @LibTypAdh," & Environment.NewLine &
                "            @LibTypInstal," & Environment.NewLine &
                "            @LibZone," & Environment.NewLine &
                "            @NatureContrat," & Environment.NewLine &
                "            @NbPass," & Environment.NewLine &
                "            @NbPostTrai," & Environment.NewLine &
                "            @SectCL ," & Environment.NewLine &
                "            CONVERT(datetime, @TDaCes, 102)," & Environment.NewLine &
                "            CONVERT(datetime, @TDaCrea, 102)," & Environment.NewLine &
                "            CONVERT(datetime, @TDaValCLEF, 102)," & Environment.NewLine &
                "            @TypInstal," & Environment.NewLine &
                "            @UL," & Environment.NewLine &
                "            @ZoneCL," & Environment.NewLine &
                "            LEFT(@UL, 2)," & Environment.NewLine &
                "            LEFT(@UL, 8)," & Environment.NewLine &
                "            @Region," & Environment.NewLine &
                "            @LibRegion," & Environment.NewLine &
                "            @EditionFIVL," & Environment.NewLine &
                "            @LeucoFax1," & Environment.NewLine &
                "            @LeucoFax2," & Environment.NewLine &
                "            @LeucoMail1," & Environment.NewLine &
                "            @LeucoMail2," & Environment.NewLine &
                "            @LeucoSMS1," & Environment.NewLine &
                "            @LeucoSMS2," & Environment.NewLine &
                "            CONVERT(datetime, @TDaValRobot, 102)," & Environment.NewLine &
                "            @NePasFacturer," & Environment.NewLine &
                "            @NumClient," & Environment.NewLine &
                "            @Dagents)" & Environment.NewLine & Environment.NewLine &
                "END")

            ' ALTER PROCEDURE replaces the whole definition, and every parameter is required by
            ' callers because none has a default. Only @Baisse is defaulted to 0 when NULL; every
            ' other NULL parameter is inserted as NULL. DaCtle, DaCes and DaCrea are read as
            ' yyyy.mm.dd strings through style 102. A NULL stays NULL, and a string that does not
            ' parse raises a conversion error that aborts the INSERT. Cheptel and Departement are
            ' derived from @UL, which is char(13) here, so a shorter value is padded with spaces
            ' to 13 characters. Cheptel takes the first 8 characters and Departement the first 2;
            ' for example 'ABCDEFGHIJKLM' gives 'ABCDEFGH' and 'AB'. Here Cheptel comes before
            ' Departement in both the column list and the VALUES list, the reverse of
            ' sp_SPTBCH_V_CL_UL, so the LEFT expressions must keep this order. This body is
            ' identical to sp_SPTBCH_V_CL_REFLET_D except for the target table, and a change to
            ' one usually has to be made to the other as well.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_REFLET_H" & Environment.NewLine &
                "       @Adresse varchar(30)," & Environment.NewLine &
                "       @Adresse2 varchar(30)," & Environment.NewLine &
                "       @NivEtA int," & Environment.NewLine &
                "       @Baisse int," & Environment.NewLine &
                "       @MG12 decimal(7, 1)," & Environment.NewLine &
                "       @MP12 decimal(7, 1)," & Environment.NewLine &
                "       @CeKgLa int," & Environment.NewLine &
                "       @Cell12 int," & Environment.NewLine &
                "       @Civili varchar(4)," & Environment.NewLine &
                "       @CoutCompl decimal(8, 3)," & Environment.NewLine &
                "       @PrixMoyConc decimal(8, 3)," & Environment.NewLine &
                "       @CoefTraiteAT varchar(255)," & Environment.NewLine &
                "       @TotCompl int," & Environment.NewLine &
                "       @Commune varchar(30)," & Environment.NewLine &
                "       @CoProd int," & Environment.NewLine &
                "       @CPostal varchar(5)," & Environment.NewLine &
                "       @DaCtle varchar(10)," & Environment.NewLine &
                "       @EuroKgLa int," & Environment.NewLine &
                "       @GrouAli varchar(2)," & Environment.NewLine &
                "       @GrouProd varchar(2)," & Environment.NewLine &
                "       @LaitAuton decimal(4, 1)," & Environment.NewLine &
                "       @Lait12 decimal(7, 1)," & Environment.NewLine &
                "       @LaitTot decimal(5, 1)," & Environment.NewLine &
                "       @LPUFCO decimal(5, 1)," & Environment.NewLine &
                "       @LPUFFG decimal(5, 1)," & Environment.NewLine &
                "       @LaitVT decimal(3, 1)," & Environment.NewLine &
                "       @CellMoyMu int," & Environment.NewLine &
                "       @CellMoyPri int," & Environment.NewLine &
                "       @CellMoyT int," & Environment.NewLine &
                "       @RgMoyLac decimal(2, 1)," & Environment.NewLine &
                "       @MMC decimal(3, 1)," & Environment.NewLine &
                "       @MSU12 decimal(5, 1)," & Environment.NewLine &
                "       @NB300T int," & Environment.NewLine &
                "       @NB800T int," & Environment.NewLine &
                "       @NB300M int," & Environment.NewLine &
                "       @NB380M int," & Environment.NewLine &
                "       @NB800M int," & Environment.NewLine &
                "       @NB300P int," & Environment.NewLine &
                "       @NB380P int," & Environment.NewLine &
                "       @NB800P int," & Environment.NewLine &
                "       @NbL1C1Vel int," & Environment.NewLine &
                "       @NbLXC1Vel int," & Environment.NewLine &
                "       @NbC1Vel int," & Environment.NewLine &
                "       @NbVTMu int," & Environment.NewLine &
                "       @NbNC int," & Environment.NewLine &
                "       @NbTaries int," & Environment.NewLine &
                "       @NbVP int," & Environment.NewLine &
                "       @NbVT int," & Environment.NewLine &
                "       @NiVePri decimal(3, 1)," & Environment.NewLine &
                "       @NiVeMu decimal(3, 1)," & Environment.NewLine &
                "       @NomPre varchar(30)," & Environment.NewLine &
                "       @UL char(13)," & Environment.NewLine &
                "       @NumMicro varchar(3)," & Environment.NewLine &
                "       @Origine varchar(1)," & Environment.NewLine &
                "       @PC300T decimal(5, 2)," & Environment.NewLine &
                "       @PC800T decimal(5, 2)," & Environment.NewLine &
                "       @PCLI80 decimal(5, 2)," & Environment.NewLine &
                "       @PCL1 decimal(5, 2)," & Environment.NewLine &
                "       @PrixLait decimal(8, 3)," & Environment.NewLine &
                "       @ProdLaHCon decimal(4, 1)," & Environment.NewLine &
                "       @RaceDom varchar(2)," & Environment.NewLine &
                "       @RappTrait decimal(3, 2)," & Environment.NewLine &
                "       @SectCL varchar(3)," & Environment.NewLine &
                "       @TotLaiPri decimal(8, 2)," & Environment.NewLine &
                "       @Uree decimal(5, 2)," & Environment.NewLine &
                "       @TB12 decimal(4, 2)," & Environment.NewLine &
                "       @TBmoy decimal(3, 1)," & Environment.NewLine &
                "       @TBmoyVelPri decimal(4, 2)," & Environment.NewLine &
                "       @CellPriVel decimal(4, 2)," & Environment.NewLine &
                "       @DaCes varchar(10)," & Environment.NewLine &
                "       @DaCrea varchar(10)," & Environment.NewLine &
                "       @TotDurLact int," & Environment.NewLine &
                "       @TP12 decimal(4, 2)," & Environment.NewLine &
                "       @TPmoy decimal(3, 1)," & Environment.NewLine &
                "       @TPmoyVelPri decimal(4, 2)," & Environment.NewLine &
                "       @PerTraite varchar(255)," & Environment.NewLine &
                "       @ValEnergFour decimal(5, 1)," & Environment.NewLine &
                "       @ZoneCL varchar(2)," & Environment.NewLine &
                "       @EdiReflet int" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
                "     IF (@Baisse IS NULL) SET @Baisse=0;" & Environment.NewLine & Environment.NewLine &
                "     INSERT INTO belterex.CL_REFLET_H" & Environment.NewLine &
                "           (Adresse," & Environment.NewLine &
                "            Adresse2," & Environment.NewLine &
                "            NivEtA," & Environment.NewLine &
                "            Baisse," & Environment.NewLine &
                "            MG12," & Environment.NewLine &
                "            MP12," & Environment.NewLine &
                "            CeKgLa," & Environment.NewLine &
                "            Cell12," & Environment.NewLine &
                "            Civili," & Environment.NewLine &
                "            CoutCompl," & Environment.NewLine &
                "            PrixMoyConc," & Environment.NewLine &
                "            CoefTraiteAT," & Environment.NewLine &
                "            TotCompl," & Environment.NewLine &
                "            Commune," & Environment.NewLine &
                "            CoProd," & Environment.NewLine &
                "            CPostal," & Environment.NewLine &
                "            DaCtle," & Environment.NewLine &
                "            EuroKgLa," & Environment.NewLine &
                "            GrouAli," & Environment.NewLine &
                "            GrouProd," & Environment.NewLine &
                "            LaitAuton," & Environment.NewLine &
                "            Lait12," & Environment.NewLine &
                "            LaitTot," & Environment.NewLine &
                "            LPUFCO," & Environment.NewLine &
                "            LPUFFG," & Environment.NewLine &
                "            LaitVT," & Environment.NewLine &
                "            CellMoyMu," & Environment.NewLine &
                "            CellMoyPri," & Environment.NewLine &
                "            CellMoyT," & Environment.NewLine &
                "            RgMoyLac," & Environment.NewLine &
                "            MMC," & Environment.NewLine &
                "            MSU12," & Environment.NewLine &
                "            NB300T," & Environment.NewLine &
                "            NB800T," & Environment.NewLine &
                "            NB300M," & Environment.NewLine &
                "            NB380M," & Environment.NewLine &
                "            NB800M," & Environment.NewLine &
                "            NB300P," & Environment.NewLine &
                "            NB380P," & Environment.NewLine &
                "            NB800P," & Environment.NewLine &
                "            NbL1C1Vel," & Environment.NewLine &
                "            NbLXC1Vel," & Environment.NewLine &
                "            NbC1Vel," & Environment.NewLine &
                "            NbVTMu," & Environment.NewLine &
                "            NbNC," & Environment.NewLine &
                "            NbTaries," & Environment.NewLine &
                "            NbVP," & Environment.NewLine &
                "            NbVT," & Environment.NewLine &
                "            NiVePri," & Environment.NewLine &
                "            NiVeMu," & Environment.NewLine &
                "            NomPre," & Environment.NewLine &
                "            UL," & Environment.NewLine &
                "            NumMicro," & Environment.NewLine &
                "            Origine," & Environment.NewLine &
                "            PC300T," & Environment.NewLine &
                "            PC800T," & Environment.NewLine &
                "            PCLI80," & Environment.NewLine &
                "            PCL1," & Environment.NewLine &
                "            PrixLait," & Environment.NewLine &
                "            ProdLaHCon," & Environment.NewLine &
                "            RaceDom," & Environment.NewLine &
                "            RappTrait," & Environment.NewLine &
                "            SectCL," & Environment.NewLine &
                "            TotLaiPri," & Environment.NewLine &
                "            Uree," & Environment.NewLine &
                "            TB12," & Environment.NewLine &
                "            TBmoy," & Environment.NewLine &
                "            TBmoyVelPri," & Environment.NewLine &
                "            CellPriVel," & Environment.NewLine &
                "            DaCes," & Environment.NewLine &
                "            DaCrea," & Environment.NewLine &
                "            TotDurLact," & Environment.NewLine &
                "            TP12," & Environment.NewLine &
                "            TPmoy," & Environment.NewLine &
                "            TPmoyVelPri," & Environment.NewLine &
                "            PerTraite," & Environment.NewLine &
                "            ValEnergFour," & Environment.NewLine &
                "            ZoneCL," & Environment.NewLine &
                "            EdiReflet," & Environment.NewLine &
                "            Cheptel," & Environment.NewLine &
                "            Departement)" & Environment.NewLine &
                "     VALUES" & Environment.NewLine &
                "           (@Adresse," & Environment.NewLine &
                "            @Adresse2," & Environment.NewLine &
                "            @NivEtA," & Environment.NewLine &
                "            @Baisse," & Environment.NewLine &
                "            @MG12," & Environment.NewLine &
                "            @MP12," & Environment.NewLine &
                "            @CeKgLa," & Environment.NewLine &
                "            @Cell12," & Environment.NewLine &
                "            @Civili," & Environment.NewLine &
                "            @CoutCompl," & Environment.NewLine &
                "            @PrixMoyConc," & Environment.NewLine &
                "            @CoefTraiteAT," & Environment.NewLine &
                "            @TotCompl," & Environment.NewLine &
                "            @Commune," & Environment.NewLine &
                "            @CoProd," & Environment.NewLine &
                "            @CPostal," & Environment.NewLine &
                "            CONVERT(datetime, @DaCtle, 102)," & Environment.NewLine &
                "            @EuroKgLa," & Environment.NewLine &
                "            @GrouAli," & Environment.NewLine &
                "            @GrouProd," & Environment.NewLine &
                "            @LaitAuton," & Environment.NewLine &
                "            @Lait12," & Environment.NewLine &
                "            @LaitTot," & Environment.NewLine &
                "            @LPUFCO," & Environment.NewLine &
                "            @LPUFFG," & Environment.NewLine &
                "            @LaitVT," & Environment.NewLine &
                "            @CellMoyMu," & Environment.NewLine &
                "            @CellMoyPri," & Environment.NewLine &
                "            @CellMoyT," & Environment.NewLine &
                "            @RgMoyLac," & Environment.NewLine &
                "            @MMC," & Environment.NewLine &
                "            @MSU12," & Environment.NewLine &
                "            @NB300T," & Environment.NewLine &
                "            @NB800T," & Environment.NewLine &
                "            @NB300M," & Environment.NewLine &
                "            @NB380M," & Environment.NewLine &
                "            @NB800M," & Environment.NewLine &
                "            @NB300P," & Environment.NewLine &
                "            @NB380P," & Environment.NewLine &
                "            @NB800P," & Environment.NewLine &
                "            @NbL1C1Vel," & Environment.NewLine &
                "            @NbLXC1Vel," & Environment.NewLine &
                "            @NbC1Vel," & Environment.NewLine &
                "            @NbVTMu," & Environment.NewLine &
                "            @NbNC," & Environment.NewLine &
                "            @NbTaries," & Environment.NewLine &
                "            @NbVP," & Environment.NewLine &
                "            @NbVT," & Environment.NewLine &
                "            @NiVePri," & Environment.NewLine &
                "            @NiVeMu," & Environment.NewLine &
                "            @NomPre," & Environment.NewLine &
                "            @UL," & Environment.NewLine &
                "            @NumMicro," & Environment.NewLine &
                "            @Origine," & Environment.NewLine &
                "            @PC300T," & Environment.NewLine &
                "            @PC800T," & Environment.NewLine &
                "            @PCLI80," & Environment.NewLine &
                "            @PCL1," & Environment.NewLine &
                "            @PrixLait," & Environment.NewLine &
                "            @ProdLaHCon," & Environment.NewLine &
                "            @RaceDom," & Environment.NewLine &
                "            @RappTrait," & Environment.NewLine &
                "            @SectCL," & Environment.NewLine &
                "            @TotLaiPri," & Environment.NewLine &
                "            @Uree," & Environment.NewLine &
                "            @TB12," & Environment.NewLine &
                "            @TBmoy," & Environment.NewLine &
                "            @TBmoyVelPri," & Environment.NewLine &
                "            @CellPriVel," & Environment.NewLine &
                "            CONVERT(datetime, @DaCes, 102)," & Environment.NewLine &
                "            CONVERT(datetime, @DaCrea, 102)," & Environment.NewLine &
                "            @TotDurLact," & Environment.NewLine &
                "            @TP12," & Environment.NewLine &
                "            @TPmoy," & Environment.NewLine &
                "            @TPmoyVelPri," & Environment.NewLine &
                "            @PerTraite," & Environment.NewLine &
                "            @ValEnergFour," & Environment.NewLine &
                "            @ZoneCL," & Environment.NewLine &
                "            @EdiReflet," & Environment.NewLine &
                "            LEFT(@UL, 8)," & Environment.NewLine &
                "            LEFT(@UL, 2))" & Environment.NewLine & Environment.NewLine &
                "END")

            ' Same definition as sp_SPTBCH_V_CL_REFLET_H above, but it inserts into CL_REFLET_D.
            ' The same rules apply: every parameter is required, only @Baisse is replaced by 0
            ' when NULL, date strings use the yyyy.mm.dd style 102, and Cheptel then Departement
            ' are taken as LEFT(@UL, 8) and LEFT(@UL, 2) in that order. The parameter lists and
            ' column lists of the two procedures should be kept in step.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_REFLET_D" & Environment.NewLine &
                "       @Adresse varchar(30)," & Environment.NewLine &
                "       @Adresse2 varchar(30)," & Environment.NewLine &
                "       @NivEtA int," & Environment.NewLine &
                "       @Baisse int," & Environment.NewLine &
                "       @MG12 decimal(7, 1)," & Environment.NewLine &
                "       @MP12 decimal(7, 1)," & Environment.NewLine &
                "       @CeKgLa int," & Environment.NewLine &
                "       @Cell12 int," & Environment.NewLine &
                "       @Civili varchar(4)," & Environment.NewLine &
                "       @CoutCompl decimal(8, 3)," & Environment.NewLine &
                "       @PrixMoyConc decimal(8, 3)," & Environment.NewLine &
                "       @CoefTraiteAT varchar(255)," & Environment.NewLine &
                "       @TotCompl int," & Environment.NewLine &
                "       @Commune varchar(30)," & Environment.NewLine &
                "       @CoProd int," & Environment.NewLine &
                "       @CPostal varchar(5)," & Environment.NewLine &
                "       @DaCtle varchar(10)," & Environment.NewLine &
                "       @EuroKgLa int," & Environment.NewLine &
                "       @GrouAli varchar(2)," & Environment.NewLine &
                "       @GrouProd varchar(2)," & Environment.NewLine &
                "       @LaitAuton decimal(4, 1)," & Environment.NewLine &
                "       @Lait12 decimal(7, 1)," & Environment.NewLine &
                "       @LaitTot decimal(5, 1)," & Environment.NewLine &
                "       @LPUFCO decimal(5, 1)," & Environment.NewLine &
                "       @LPUFFG decimal(5, 1)," & Environment.NewLine &
                "       @LaitVT decimal(3, 1)," & Environment.NewLine &
                "       @CellMoyMu int," & Environment.NewLine &
                "       @CellMoyPri int," & Environment.NewLine &
                "       @CellMoyT int," & Environment.NewLine &
                "       @RgMoyLac decimal(2, 1)," & Environment.NewLine &
                "       @MMC decimal(3, 1)," & Environment.NewLine &
                "       @MSU12 decimal(5, 1)," & Environment.NewLine &
                "       @NB300T int," & Environment.NewLine &
                "       @NB800T int," & Environment.NewLine &
                "       @NB300M int," & Environment.NewLine &
                "       @NB380M int," & Environment.NewLine &
                "       @NB800M int," & Environment.NewLine &
                "       @NB300P int," & Environment.NewLine &
                "       @NB380P int," & Environment.NewLine &
                "       @NB800P int," & Environment.NewLine &
                "       @NbL1C1Vel int," & Environment.NewLine &
                "       @NbLXC1Vel int," & Environment.NewLine &
                "       @NbC1Vel int," & Environment.NewLine &
                "       @NbVTMu int," & Environment.NewLine &
                "       @NbNC int," & Environment.NewLine &
                "       @NbTaries int," & Environment.NewLine &
                "       @NbVP int," & Environment.NewLine &
                "       @NbVT int," & Environment.NewLine &
                "       @NiVePri decimal(3, 1)," & Environment.NewLine &
                "       @NiVeMu decimal(3, 1)," & Environment.NewLine &
                "       @NomPre varchar(30)," & Environment.NewLine &
                "       @UL char(13)," & Environment.NewLine &
                "       @NumMicro varchar(3)," & Environment.NewLine &
                "       @Origine varchar(1)," & Environment.NewLine &
                "       @PC300T decimal(5, 2)," & Environment.NewLine &
                "       @PC800T decimal(5, 2)," & Environment.NewLine &
                "       @PCLI80 decimal(5, 2)," & Environment.NewLine &
                "       @PCL1 decimal(5, 2)," & Environment.NewLine &
                "       @PrixLait decimal(8, 3)," & Environment.NewLine &
                "       @ProdLaHCon decimal(4, 1)," & Environment.NewLine &
                "       @RaceDom varchar(2)," & Environment.NewLine &
                "       @RappTrait decimal(3, 2)," & Environment.NewLine &
                "       @SectCL varchar(3)," & Environment.NewLine &
                "       @TotLaiPri decimal(8, 2)," & Environment.NewLine &
                "       @Uree decimal(5, 2)," & Environment.NewLine &
                "       @TB12 decimal(4, 2)," & Environment.NewLine &
                "       @TBmoy decimal(3, 1)," & Environment.NewLine &
                "       @TBmoyVelPri decimal(4, 2)," & Environment.NewLine &
                "       @CellPriVel decimal(4, 2)," & Environment.NewLine &
                "       @DaCes varchar(10)," & Environment.NewLine &
                "       @DaCrea varchar(10)," & Environment.NewLine &
                "       @TotDurLact int," & Environment.NewLine &
                "       @TP12 decimal(4, 2)," & Environment.NewLine &
                "       @TPmoy decimal(3, 1)," & Environment.NewLine &
                "       @TPmoyVelPri decimal(4, 2)," & Environment.NewLine &
                "       @PerTraite varchar(255)," & Environment.NewLine &
                "       @ValEnergFour decimal(5, 1)," & Environment.NewLine &
                "       @ZoneCL varchar(2)," & Environment.NewLine &
                "       @EdiReflet int" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
                "     IF (@Baisse IS NULL) SET @Baisse=0;" & Environment.NewLine & Environment.NewLine &
                "     INSERT INTO belterex.CL_REFLET_D" & Environment.NewLine &
                "           (Adresse," & Environment.NewLine &
                "            Adresse2," & Environment.NewLine &
                "            NivEtA," & Environment.NewLine &
                "            Baisse," & Environment.NewLine &
                "            MG12," & Environment.NewLine &
                "            MP12," & Environment.NewLine &
                "            CeKgLa," & Environment.NewLine &
                "            Cell12," & Environment.NewLine &
                "            Civili," & Environment.NewLine &
                "            CoutCompl," & Environment.NewLine &
                "            PrixMoyConc," & Environment.NewLine &
                "            CoefTraiteAT," & Environment.NewLine &
                "            TotCompl," & Environment.NewLine &
                "            Commune," & Environment.NewLine &
                "            CoProd," & Environment.NewLine &
                "            CPostal," & Environment.NewLine &
                "            DaCtle," & Environment.NewLine &
                "            EuroKgLa," & Environment.NewLine &
                "            GrouAli," & Environment.NewLine &
                "            GrouProd," & Environment.NewLine &
                "            LaitAuton," & Environment.NewLine &
                "            Lait12," & Environment.NewLine &
                "            LaitTot," & Environment.NewLine &
                "            LPUFCO," & Environment.NewLine &
                "            LPUFFG," & Environment.NewLine &
                "            LaitVT," & Environment.NewLine &
                "            CellMoyMu," & Environment.NewLine &
                "            CellMoyPri," & Environment.NewLine &
                "            CellMoyT," & Environment.NewLine &
                "            RgMoyLac," & Environment.NewLine &
                "            MMC," & Environment.NewLine &
                "            MSU12," & Environment.NewLine &
                "            NB300T," & Environment.NewLine &
                "            NB800T," & Environment.NewLine &
                "            NB300M," & Environment.NewLine &
                "            NB380M," & Environment.NewLine &
                "            NB800M," & Environment.NewLine &
                "            NB300P," & Environment.NewLine &
                "            NB380P," & Environment.NewLine &
                "            NB800P," & Environment.NewLine &
                "            NbL1C1Vel," & Environment.NewLine &
                "            NbLXC1Vel," & Environment.NewLine &
                "            NbC1Vel," & Environment.NewLine &
                "            NbVTMu," & Environment.NewLine &
                "            NbNC," & Environment.NewLine &
                "            NbTaries," & Environment.NewLine &
                "            NbVP," & Environment.NewLine &
                "            NbVT," & Environment.NewLine &
                "            NiVePri," & Environment.NewLine &
                "            NiVeMu," & Environment.NewLine &
                "            NomPre," & Environment.NewLine &
                "            UL," & Environment.NewLine &
                "            NumMicro," & Environment.NewLine &
                "            Origine," & Environment.NewLine &
                "            PC300T," & Environment.NewLine &
                "            PC800T," & Environment.NewLine &
                "            PCLI80," & Environment.NewLine &
                "            PCL1," & Environment.NewLine &
                "            PrixLait," & Environment.NewLine &
                "            ProdLaHCon," & Environment.NewLine &
                "            RaceDom," & Environment.NewLine &
                "            RappTrait," & Environment.NewLine &
                "            SectCL," & Environment.NewLine &
                "            TotLaiPri," & Environment.NewLine &
                "            Uree," & Environment.NewLine &
                "            TB12," & Environment.NewLine &
                "            TBmoy," & Environment.NewLine &
                "            TBmoyVelPri," & Environment.NewLine &
                "            CellPriVel," & Environment.NewLine &
                "            DaCes," & Environment.NewLine &
                "            DaCrea," & Environment.NewLine &
                "            TotDurLact," & Environment.NewLine &
                "            TP12," & Environment.NewLine &
                "            TPmoy," & Environment.NewLine &
                "            TPmoyVelPri," & Environment.NewLine &
                "            PerTraite," & Environment.NewLine &
                "            ValEnergFour," & Environment.NewLine &
                "            ZoneCL," & Environment.NewLine &
                "            EdiReflet," & Environment.NewLine &
                "            Cheptel," & Environment.NewLine &
                "            Departement)" & Environment.NewLine &
                "     VALUES" & Environment.NewLine &
                "           (@Adresse," & Environment.NewLine &
                "            @Adresse2," & Environment.NewLine &
                "            @NivEtA," & Environment.NewLine &
                "            @Baisse," & Environment.NewLine &
                "            @MG12," & Environment.NewLine &
                "            @MP12," & Environment.NewLine &
                "            @CeKgLa," & Environment.NewLine &
                "            @Cell12," & Environment.NewLine &
                "            @Civili," & Environment.NewLine &
                "            @CoutCompl," & Environment.NewLine &
                "            @PrixMoyConc," & Environment.NewLine &
                "            @CoefTraiteAT," & Environment.NewLine &
                "            @TotCompl," & Environment.NewLine &
                "            @Commune," & Environment.NewLine &
                "            @CoProd," & Environment.NewLine &
                "            @CPostal," & Environment.NewLine &
                "            CONVERT(datetime, @DaCtle, 102)," & Environment.NewLine &
                "            @EuroKgLa," & Environment.NewLine &
                "            @GrouAli," & Environment.NewLine &
                "            @GrouProd," & Environment.NewLine &
                "            @LaitAuton," & Environment.NewLine &
                "            @Lait12," & Environment.NewLine &
                "            @LaitTot," & Environment.NewLine &
                "            @LPUFCO," & Environment.NewLine &
                "            @LPUFFG," & Environment.NewLine &
                "            @LaitVT," & Environment.NewLine &
                "            @CellMoyMu," & Environment.NewLine &
                "            @CellMoyPri," & Environment.NewLine &
                "            @CellMoyT," & Environment.NewLine &
                "            @RgMoyLac," & Environment.NewLine &
                "            @MMC," & Environment.NewLine &
                "            @MSU12," & Environment.NewLine &
                "            @NB300T," & Environment.NewLine &
                "            @NB800T," & Environment.NewLine &
                "            @NB300M," & Environment.NewLine &
                "            @NB380M," & Environment.NewLine &
                "            @NB800M," & Environment.NewLine &
                "            @NB300P," & Environment.NewLine &
                "            @NB380P," & Environment.NewLine &
                "            @NB800P," & Environment.NewLine &
                "            @NbL1C1Vel," & Environment.NewLine &
                "            @NbLXC1Vel," & Environment.NewLine &
                "            @NbC1Vel," & Environment.NewLine &
                "            @NbVTMu," & Environment.NewLine &
                "            @NbNC," & Environment.NewLine &
                "            @NbTaries," & Environment.NewLine &
                "            @NbVP," & Environment.NewLine &
                "            @NbVT," & Environment.NewLine &
                "            @NiVePri," & Environment.NewLine &
                "            @NiVeMu," & Environment.NewLine &
                "            @NomPre," & Environment.NewLine &
                "            @UL," & Environment.NewLine &
                "            @NumMicro," & Environment.NewLine &
                "            @Origine," & Environment.NewLine &
                "            @PC300T," & Environment.NewLine &
                "            @PC800T," & Environment.NewLine &
                "            @PCLI80," & Environment.NewLine &
                "            @PCL1," & Environment.NewLine &
                "            @PrixLait," & Environment.NewLine &
                "            @ProdLaHCon," & Environment.NewLine &
                "            @RaceDom," & Environment.NewLine &
                "            @RappTrait," & Environment.NewLine &
                "            @SectCL," & Environment.NewLine &
                "            @TotLaiPri," & Environment.NewLine &
                "            @Uree," & Environment.NewLine &
                "            @TB12," & Environment.NewLine &
                "            @TBmoy," & Environment.NewLine &
                "            @TBmoyVelPri," & Environment.NewLine &
                "            @CellPriVel," & Environment.NewLine &
                "            CONVERT(datetime, @DaCes, 102)," & Environment.NewLine &
                "            CONVERT(datetime, @DaCrea, 102)," & Environment.NewLine &
                "            @TotDurLact," & Environment.NewLine &
                "            @TP12," & Environment.NewLine &
                "            @TPmoy," & Environment.NewLine &
                "            @TPmoyVelPri," & Environment.NewLine &
                "            @PerTraite," & Environment.NewLine &
                "            @ValEnergFour," & Environment.NewLine &
                "            @ZoneCL," & Environment.NewLine &
                "            @EdiReflet," & Environment.NewLine &
                "            LEFT(@UL, 8)," & Environment.NewLine &
                "            LEFT(@UL, 2))" & Environment.NewLine & Environment.NewLine &
                "END")
        End Sub

    End Class
End Namespace
