Imports GallaTor.Data

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Upgrade step taking the schema from version 27 to 28. It adds notice lookups on CIRC, a
    ''' robot validation date on CL_UL, and morning and evening fields on ULCLDB. Each column is
    ''' queued before the procedure that writes it.
    ''' </summary>
    Friend NotInheritable Class Version0027To0028Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so the step can be built without outside input. Each new instance
        ''' gets its own worker from BelterexDataWorker.NewInstance and its own BelterexDataChecker,
        ''' which go to the base class together with the version pair.
        ''' </summary>
        Public Sub New()
            ' The integers 27 and 28 are the only version data this class passes to the base: 27
            ' is the version the step starts from and 28 the one it produces. Keep them matching
            ' the class name, Version0027To0028, and its summary.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 27, 28)
        End Sub

        ''' <summary>
        ''' Overrides the base hook and only queues SQL text; nothing runs here. Each CREATE or
        ''' ALTER PROCEDURE is queued as its own entry because SQL Server requires it to be the only
        ''' statement in its batch, so joining two would fail. The three CIRC procedures use CREATE,
        ''' so none may already exist at version 27, while the two ALTERed procedures must already
        ''' exist. When CIRC exists, every column a body names must exist too or creation fails,
        ''' which is also why each table change precedes the procedure that uses it.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Returns every CIRC row whose Identifiant equals the argument. A NULL argument
            ' matches nothing.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_CIRC" & Environment.NewLine &
                       "       @Identifiant varchar(20)" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine &
                       "  SELECT * FROM belterex.CIRC" & Environment.NewLine &
                       "  WHERE (Identifiant=@Identifiant)" & Environment.NewLine &
                       "END")
            ' Both parts must match. The arguments are fixed-width char, so shorter values are
            ' padded with blanks, and SQL Server ignores trailing spaces when comparing with '='.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CIRC_Cheptel" & Environment.NewLine &
                       "       @CpCheptelNot char(2)," & Environment.NewLine &
                       "       @CheptelNot char(8)" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine &
                       "  SELECT * FROM belterex.CIRC" & Environment.NewLine &
                       "  WHERE ((CpCheptelNot=@CpCheptelNot) AND (CheptelNot=@CheptelNot))" & Environment.NewLine &
                       "END")
            ' BETWEEN includes both bounds and compares full datetimes. If @DtFinNotif is midnight
            ' of a day, a notice at 10:30 that day is left out, so callers must pass the end of
            ' the day to cover it. ModeNotif is matched with LIKE against a one-character pattern:
            ' '%' matches any non-NULL mode, and a letter matches only that mode. Rows with a NULL
            ' TDNotif or ModeNotif never match, and a NULL argument matches nothing.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CIRC_CheptelPeriodeMode" & Environment.NewLine &
                       "       @CpCheptelNot char(2)," & Environment.NewLine &
                       "       @CheptelNot char(8)," & Environment.NewLine &
                       "       @DtDebutNotif datetime," & Environment.NewLine &
                       "       @DtFinNotif datetime," & Environment.NewLine &
                       "       @ModeNotif varchar(1)" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine &
                       "  SELECT * FROM belterex.CIRC" & Environment.NewLine &
                       "  WHERE ((CpCheptelNot=@CpCheptelNot) AND (CheptelNot=@CheptelNot)" & Environment.NewLine &
                       "     AND (TDNotif BETWEEN @DtDebutNotif AND @DtFinNotif)" & Environment.NewLine &
                       "     AND (ModeNotif LIKE @ModeNotif))" & Environment.NewLine &
                       "END")

            ' The CL_UL insert procedure below lists neither AdhUPRA1 nor AdhUPRA2.
            EnqueueDropColumn("belterex", "CL_UL", "AdhUPRA1", True)
            ' Each column is dropped by its own call, with the schema and table passed separately
            ' from the column name. No statement in this step reads AdhUPRA1 or AdhUPRA2 first, so
            ' their values are not carried anywhere. After the two drops and the TDaValRobot add,
            ' the insert procedure takes 43 parameters and fills 44 columns: each parameter goes
            ' to the column of the same name, plus Cheptel, computed from @UL. The column list and
            ' VALUES list pair by position, so a column added to one must go at the same place in
            ' the other.
            EnqueueDropColumn("belterex", "CL_UL", "AdhUPRA2", True)
            ' The column is nullable, so existing rows simply get NULL and no backfill step is
            ' needed, unlike DtNaissance in the 26 to 27 update.
            Enqueue("ALTER TABLE belterex.CL_UL ADD TDaValRobot datetime NULL;")
            ' This is queued after TDaValRobot is added, because the body names that column.
            ' TDaCes, TDaCrea, TDaValCLEF and TDaValRobot arrive as 'yyyy.mm.dd' text and go
            ' through style 102; a NULL stays NULL. Cheptel is filled from the first 8 characters
            ' of @UL rather than passed in. Callers binding by position must follow this parameter
            ' order, with @TDaValRobot last.
            EnqueueWithInfo(
                "ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_UL" & Environment.NewLine &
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
                "      @Departement varchar(2)," & Environment.NewLine &
                "      @Region varchar(3)," & Environment.NewLine &
                "      @LibRegion varchar(35)," & Environment.NewLine &
                "      @EditionFIVL varchar(1)," & Environment.NewLine &
                "      @LeucoFax1 varchar(20)," & Environment.NewLine &
                "      @LeucoFax2 varchar(20)," & Environment.NewLine &
                "      @LeucoMail1 varchar(100)," & Environment.NewLine &
                "      @LeucoMail2 varchar(100)," & Environment.NewLine &
                "      @LeucoSMS1 varchar(45)," & Environment.NewLine &
                "      @LeucoSMS2 varchar(45)," & Environment.NewLine &
                "      @TDaValRobot varchar(10)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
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
                "            TDaValRobot)" & Environment.NewLine &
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
                "            @Departement," & Environment.NewLine &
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
                "            CONVERT(datetime, @TDaValRobot, 102))" & Environment.NewLine & Environment.NewLine &
                "END")

            ' The three ULCLDB columns are nullable, so existing rows keep NULL. They must exist
            ' before the procedure below, which writes them.
            Enqueue("ALTER TABLE belterex.ULCLDB ADD EXMACL varchar(1) NULL;")
            ' LATOMA is written exactly as passed to the procedure below, with no computation,
            ' unlike TempsTraiteMatin: an argument of 12 is stored as 12, and a NULL as NULL. Its
            ' int type matches the @LATOMA parameter, so the insert needs no conversion. Like the
            ' other two adds, this needs the column to be absent at version 27, because ADD of a
            ' name already present on the table raises an error.
            Enqueue("ALTER TABLE belterex.ULCLDB ADD LATOMA int NULL;")
            ' With LATOSO added, the procedure below inserts 22 columns from 19 parameters. The
            ' three extra values are NumCheptel and the two durations, which the procedure
            ' computes itself. The three new columns sit last in both the column list and the
            ' VALUES list, at positions 20 to 22. The lists pair by position, so @EXMACL lands in
            ' EXMACL only because both are twentieth. A caller that omits any of the three new
            ' parameters gets an error, since none of them has a default value.
            Enqueue("ALTER TABLE belterex.ULCLDB ADD LATOSO int NULL;")
            ' HODEMA to HOFIMA gives TempsTraiteMatin and HODESO to HOFISO gives TempsTraiteSoir,
            ' both in minutes. If either time of a pair is NULL, that duration is NULL. DATEDIFF
            ' counts minute boundaries crossed, not elapsed seconds: 06:15 to 07:05 gives 50, and
            ' 06:15:59 to 06:16:00 gives 1. NumCheptel is the first 8 characters of @NUMEUL. The
            ' date parameters here are already datetime, so no style 102 conversion applies.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_X_ULCLDB_67" & Environment.NewLine &
                       "      @COPAUL char(2)," & Environment.NewLine &
                       "      @NUMEUL char(13)," & Environment.NewLine &
                       "      @DAPAUL datetime," & Environment.NewLine &
                       "      @PRTRTR char(1)," & Environment.NewLine &
                       "      @IDAGTR char(3)," & Environment.NewLine &
                       "      @HODEMA datetime," & Environment.NewLine &
                       "      @HODESO datetime," & Environment.NewLine &
                       "      @HOFIMA datetime," & Environment.NewLine &
                       "      @HOFISO datetime," & Environment.NewLine &
                       "      @COEFAT smallint," & Environment.NewLine &
                       "      @DCRE datetime," & Environment.NewLine &
                       "      @DMAJ datetime," & Environment.NewLine &
                       "      @COOC char(4)," & Environment.NewLine &
                       "      @COSI char(1)," & Environment.NewLine &
                       "      @COSU char(1)," & Environment.NewLine &
                       "      @EXPAUL varchar(1)," & Environment.NewLine &
                       "      @EXMACL varchar(1)," & Environment.NewLine &
                       "      @LATOMA int," & Environment.NewLine &
                       "      @LATOSO int" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine & Environment.NewLine &
                       "     DECLARE @TempsTraiteMatin int;" & Environment.NewLine &
                       "     IF ((@HODEMA IS NULL) OR (@HOFIMA IS NULL))" & Environment.NewLine &
                       "        BEGIN" & Environment.NewLine &
                       "             SET @TempsTraiteMatin = NULL;" & Environment.NewLine &
                       "        END" & Environment.NewLine &
                       "     ELSE" & Environment.NewLine &
                       "         BEGIN" & Environment.NewLine &
                       "             SET @TempsTraiteMatin = DATEDIFF(n,@HODEMA,@HOFIMA);" & Environment.NewLine &
                       "         END" & Environment.NewLine & Environment.NewLine &
                       "     DECLARE @TempsTraiteSoir int;" & Environment.NewLine &
                       "     IF ((@HODESO IS NULL) OR (@HOFISO IS NULL))" & Environment.NewLine &
                       "        BEGIN" & Environment.NewLine &
                       "             SET @TempsTraiteSoir = NULL;" & Environment.NewLine &
                       "        END" & Environment.NewLine &
                       "     ELSE" & Environment.NewLine &
                       "         BEGIN" & Environment.NewLine &
                       "             SET @TempsTraiteSoir = DATEDIFF(n,@HODESO,@HOFISO);" & Environment.NewLine &
                       "         END" & Environment.NewLine & Environment.NewLine & Environment.NewLine &
                       "     INSERT INTO belterex.ULCLDB" & Environment.NewLine &
                       "           (COPAUL," & Environment.NewLine &
                       "            NUMEUL," & Environment.NewLine &
                       "            DAPAUL," & Environment.NewLine &
                       "            PRTRTR," & Environment.NewLine &
                       "            IDAGTR," & Environment.NewLine &
                       "            HODEMA," & Environment.NewLine &
                       "            HODESO," & Environment.NewLine &
                       "            HOFIMA," & Environment.NewLine &
                       "            HOFISO," & Environment.NewLine &
                       "            COEFAT," & Environment.NewLine &
                       "            DCRE," & Environment.NewLine &
                       "            DMAJ," & Environment.NewLine &
                       "            COOC," & Environment.NewLine &
                       "            COSI," & Environment.NewLine &
                       "            COSU," & Environment.NewLine &
                       "            EXPAUL," & Environment.NewLine &
                       "            NumCheptel," & Environment.NewLine &
                       "            TempsTraiteMatin," & Environment.NewLine &
                       "            TempsTraiteSoir," & Environment.NewLine &
                       "            EXMACL," & Environment.NewLine &
                       "            LATOMA," & Environment.NewLine &
                       "            LATOSO" & Environment.NewLine &
                       "           )" & Environment.NewLine &
                       "     VALUES" & Environment.NewLine &
                       "           (@COPAUL," & Environment.NewLine &
                       "            @NUMEUL," & Environment.NewLine &
                       "            @DAPAUL," & Environment.NewLine &
                       "            @PRTRTR," & Environment.NewLine &
                       "            @IDAGTR," & Environment.NewLine &
                       "            @HODEMA," & Environment.NewLine &
                       "            @HODESO," & Environment.NewLine &
                       "            @HOFIMA," & Environment.NewLine &
                       "            @HOFISO," & Environment.NewLine &
                       "            @COEFAT," & Environment.NewLine &
                       "            @DCRE," & Environment.NewLine &
                       "            @DMAJ," & Environment.NewLine &
                       "            @COOC," & Environment.NewLine &
                       "            @COSI," & Environment.NewLine &
                       "            @COSU," & Environment.NewLine &
                       "            @EXPAUL," & Environment.NewLine &
                       "            LEFT(@NUMEUL,8)," & Environment.NewLine &
                       "            @TempsTraiteMatin," & Environment.NewLine &
                       "            @TempsTraiteSoir," & Environment.NewLine &
                       "            @EXMACL," & Environment.NewLine &
                       "            @LATOMA," & Environment.NewLine &
                       "            @LATOSO);" & Environment.NewLine & Environment.NewLine &
                       "END")

        End Sub

    End Class

End Namespace
