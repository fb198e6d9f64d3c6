' Moves the belterex SQL Server schema from level 38 to 39 by filling the command queue that the
' base updater owns. The constructor gives the base class a worker, a checker and the version
' pair. The FillSqlCommands override then queues the statements in the order the schema needs
' them: two new CL_UL columns, the CL_UL insert procedure that writes them, an int type for
' CIRC.IdentifiantNumerique, and the CIRC insert procedure that stores an int there. ALTER
' PROCEDURE replaces the stored body entirely, so each queued text is the whole procedure after
' the update.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Keeps no fields of its own. All it adds to BaseSqlServerUpdater is the constructor arguments
    ''' and the SQL queued by FillSqlCommands. Because it is NotInheritable and Friend, it can only
    ''' be used as is, from inside this assembly.
    ''' </summary>
    Friend NotInheritable Class Version0038To0039Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' The updaters take version numbers in consecutive pairs: this one ends at 39 and the next
        ''' updater starts at 39, so they chain one level at a time. A fresh BelterexDataChecker is
        ''' built for each instance.
        ''' </summary>
        Public Sub New()
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 38, 39)
        End Sub

        ''' <summary>
        ''' Order matters if the queue runs in sequence. SQL Server rejects an ALTER PROCEDURE whose
        ''' INSERT names a column that an existing table lacks, so both EnqueueCreateColumn calls
        ''' must stay ahead of the CL_UL procedure. Likewise, the CIRC column change stays ahead of
        ''' the CIRC procedure that writes an int into that column.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The column is created as bit, while the procedure below takes @NePasFacturer as int.
            ' On insert SQL Server turns any nonzero int into 1 and 0 into 0, so a caller passing
            ' 5 stores 1, and NULL stays NULL.
            EnqueueCreateColumn("belterex", "CL_UL", "NePasFacturer", "bit", True)
            ' The varchar(15) here has the same length as the @NumClient parameter. A longer value
            ' is already cut to fifteen characters by the parameter type, so this column's length
            ' never makes the insert fail.
            EnqueueCreateColumn("belterex", "CL_UL", "NumClient", "varchar(15)", True)
            ' Callers must now pass @NePasFacturer and @NumClient as well, since neither parameter
            ' has a default. Departement and Cheptel are not parameters; they are taken from @UL.
            ' With @UL = '1234567890123', Departement gets '12' and Cheptel gets '12345678'; a
            ' shorter @UL yields the whole string, and a NULL @UL yields NULL for both. The four
            ' TDa* texts go through CONVERT style 102, which reads yyyy.mm.dd, and ten characters
            ' hold exactly that layout. A string that cannot be parsed raises a conversion error,
            ' and no row is added.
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
                        "      @NumClient varchar(15)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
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
                        "            NumClient)" & Environment.NewLine &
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
                        "            @NumClient)" & Environment.NewLine &
                        Environment.NewLine &
                        "END")
            ' Every existing value must convert to int, or the statement fails and the column
            ' keeps its old type. The procedure below fills this column from @Identifiant. When
            ' the identifier starts with the fixed seven-character prefix, it stores NULL, so the
            ' column has to accept NULL. Otherwise it trims trailing spaces, takes the last eight
            ' characters and converts them to int, so an identifier ending in '00012345' stores
            ' 12345. Eight digits reach at most 99999999, well inside the int range, and a
            ' non-numeric tail fails the whole insert.
            EnqueueWithInfo("ALTER TABLE [belterex].[CIRC] ALTER COLUMN [IdentifiantNumerique] int;")
            ' The procedure computes five of its stored values from the text parameters. @TDNotif
            ' and @TDEvt are read with style 102 (yyyy.mm.dd). DateHeureEvt adds @HeureEvt read
            ' with style 8 (hh:mi:ss) to the event date, so '14:30:00' puts the stored moment at
            ' 14:30 on that day; a NULL hour leaves midnight. MoisNotif and MoisEvt take the form
            ' 'yyyy-mm', and SemaineNotif and SemaineEvt the form 'yyyy-ww'. RIGHT('00'+n,2) pads
            ' the number, so month 3 gives '03'. Week numbers come from DatePart(ww) and follow
            ' the session's DATEFIRST. A NULL date makes its month and week NULL as well.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_VS_CIRC" & Environment.NewLine &
                        "      @Identifiant varchar(20)," & Environment.NewLine &
                        "      @TypeExpNot char(2)," & Environment.NewLine &
                        "      @CpCheptelNot char(2)," & Environment.NewLine &
                        "      @CheptelNot varchar(12)," & Environment.NewLine &
                        "      @CpNumAgrementNot varchar(2)," & Environment.NewLine &
                        "      @NumAgrementNot varchar(14)," & Environment.NewLine &
                        "      @SirenNot varchar(14)," & Environment.NewLine &
                        "      @RefExt varchar(20)," & Environment.NewLine &
                        "      @TypeCirc char(1)," & Environment.NewLine &
                        "      @TDNotif varchar(10)," & Environment.NewLine &
                        "      @ModeNotif char(1)," & Environment.NewLine &
                        "      @TDEvt varchar(10)," & Environment.NewLine &
                        "      @HeureEvt varchar(8)," & Environment.NewLine &
                        "      @NbOvins int," & Environment.NewLine &
                        "      @NbCaprins int," & Environment.NewLine &
                        "      @NbMorts int," & Environment.NewLine &
                        "      @CamionVide varchar(1)," & Environment.NewLine &
                        "      @Observation varchar(100)," & Environment.NewLine &
                        "      @TDEnvoi varchar(10)," & Environment.NewLine &
                        "      @Departement varchar(2)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "    DECLARE @DateNotif datetime;" & Environment.NewLine &
                        "    DECLARE @DateEvt datetime;" & Environment.NewLine &
                        Environment.NewLine &
                        "    SELECT @DateNotif = CONVERT(datetime, @TDNotif, 102);" & Environment.NewLine &
                        "    SELECT @DateEvt = CONVERT(datetime, @TDEvt, 102);" & Environment.NewLine &
                        Environment.NewLine &
                        "    DECLARE @DateHeureEvt datetime;" & Environment.NewLine &
                        "    IF (@HeureEvt IS NULL)" & Environment.NewLine &
                        "       SELECT @DateHeureEvt=@DateEvt" & Environment.NewLine &
                        "    ELSE" & Environment.NewLine &
                        "       SELECT @DateHeureEvt=@DateEvt + CONVERT(datetime, @HeureEvt, 8);" & Environment.NewLine &
                        Environment.NewLine &
                        "    DECLARE @MoisNotif char(7);" & Environment.NewLine &
                        "    DECLARE @SemaineNotif char(7);" & Environment.NewLine &
                        "    SELECT @MoisNotif = CAST(YEAR(@DateNotif) AS CHAR(4)) + '-' + RIGHT('00'+CAST(MONTH(@DateNotif) AS VARCHAR(2)),2);" & Environment.NewLine &
                        "    SELECT @SemaineNotif = CAST(YEAR(@DateNotif) AS CHAR(4)) + '-' + RIGHT('00'+CAST(DatePart(ww,@DateNotif) AS VARCHAR(2)),2);" & Environment.NewLine &
                        Environment.NewLine &
                        "    DECLARE @IdentifiantNumerique int;" & Environment.NewLine &
                        Environment.NewLine &
                        "    IF (LEFT(@Identifiant, 7) = 'S031BDN')" & Environment.NewLine &
                        "       SELECT @IdentifiantNumerique=NULL" & Environment.NewLine &
                        "    ELSE" & Environment.NewLine &
                        "       SELECT @IdentifiantNumerique=CONVERT(int, RIGHT(RTRIM(@Identifiant),8));" & Environment.NewLine &
                        Environment.NewLine &
                        "    DECLARE @MoisEvt char(7);" & Environment.NewLine &
                        "    DECLARE @SemaineEvt char(7);" & Environment.NewLine &
                        "    SELECT @MoisEvt = CAST(YEAR(@DateEvt) AS CHAR(4)) + '-' + RIGHT('00'+CAST(MONTH(@DateEvt) AS VARCHAR(2)),2);" & Environment.NewLine &
                        "    SELECT @SemaineEvt = CAST(YEAR(@DateEvt) AS CHAR(4)) + '-' + RIGHT('00'+CAST(DatePart(ww,@DateEvt) AS VARCHAR(2)),2);" & Environment.NewLine &
                        Environment.NewLine &
                        "    INSERT INTO belterex.CIRC" & Environment.NewLine &
                        "        (Identifiant," & Environment.NewLine &
                        "         TypeExpNot," & Environment.NewLine &
                        "         CpCheptelNot," & Environment.NewLine &
                        "         CheptelNot," & Environment.NewLine &
                        "         CpNumAgrementNot," & Environment.NewLine &
                        "         NumAgrementNot," & Environment.NewLine &
                        "         SirenNot," & Environment.NewLine &
                        "         RefExt," & Environment.NewLine &
                        "         TypeCirc," & Environment.NewLine &
                        "         TDNotif," & Environment.NewLine &
                        "         ModeNotif," & Environment.NewLine &
                        "         TDEvt," & Environment.NewLine &
                        "         HeureEvt," & Environment.NewLine &
                        "         NbOvins," & Environment.NewLine &
                        "         NbCaprins," & Environment.NewLine &
                        "         NbMorts," & Environment.NewLine &
                        "         CamionVide," & Environment.NewLine &
                        "         Observation," & Environment.NewLine &
                        "         TDEnvoi," & Environment.NewLine &
                        "         Departement," & Environment.NewLine &
                        "         IdentifiantNumerique," & Environment.NewLine &
                        "         SemaineNotif," & Environment.NewLine &
                        "         MoisNotif," & Environment.NewLine &
                        "         DateHeureEvt," & Environment.NewLine &
                        "         SemaineEvt," & Environment.NewLine &
                        "         MoisEvt)" & Environment.NewLine &
                        "    VALUES" & Environment.NewLine &
                        "        (@Identifiant," & Environment.NewLine &
                        "         @TypeExpNot," & Environment.NewLine &
                        "         @CpCheptelNot," & Environment.NewLine &
                        "         @CheptelNot," & Environment.NewLine &
                        "         @CpNumAgrementNot," & Environment.NewLine &
                        "         @NumAgrementNot," & Environment.NewLine &
                        "         @SirenNot," & Environment.NewLine &
                        "         @RefExt," & Environment.NewLine &
                        "         @TypeCirc," & Environment.NewLine &
                        "         @DateNotif," & Environment.NewLine &
                        "         @ModeNotif," & Environment.NewLine &
                        "         @DateEvt," & Environment.NewLine &
                        "         @HeureEvt," & Environment.NewLine &
                        "         @NbOvins," & Environment.NewLine &
                        "         @NbCaprins," & Environment.NewLine &
                        "         @NbMorts," & Environment.NewLine &
                        "         @CamionVide," & Environment.NewLine &
                        "         @Observation," & Environment.NewLine &
                        "         CONVERT(datetime, @TDEnvoi, 102)," & Environment.NewLine &
                        "         @Departement," & Environment.NewLine &
                        "         @IdentifiantNumerique," & Environment.NewLine &
                        "         @SemaineNotif," & Environment.NewLine &
                        "         @MoisNotif," & Environment.NewLine &
                        "         @DateHeureEvt," & Environment.NewLine &
                        "         @SemaineEvt," & Environment.NewLine &
                        "         @MoisEvt);" & Environment.NewLine &
                        Environment.NewLine &
                        "END")
        End Sub

    End Class
End Namespace
