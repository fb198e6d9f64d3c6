Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Moves the belterex schema from version 45 to 46. It adds columns to CL_UL and CL_AGTS, then
    ''' realigns the procedures and the view that depend on them.
    ''' </summary>
    Friend NotInheritable Class Version0045To0046Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"

        ''' <summary>
        ''' The base class gets everything it needs here: a worker from
        ''' BelterexDataWorker.NewInstance, a newly constructed BelterexDataChecker, and the version
        ''' pair. This class declares no fields of its own, so any state used during the update
        ''' lives in the base class and in the objects passed to it.
        ''' </summary>
        Public Sub New()
            ' 45 and 46 are the source and target schema versions this updater applies between.
            MyBase.New(BelterexDataWorker.NewInstance(),
                       New BelterexDataChecker(), 45, 46)
        End Sub

#End Region

#Region "Implémentation de BaseSqlServerUpdater"

        ''' <summary>
        ''' Each helper queues its commands in dependency order: columns first, then the code that
        ''' uses them. The two helpers touch different tables and do not depend on each other.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Queues the Balman column of CL_UL, then the rewritten sp_SPTBCH_V_CL_UL. Its
            ' commands sit in the queue ahead of those from Maj_CL_AGTS only because this call
            ' comes first.
            Maj_CL_UL()
            ' Makes five enqueue calls, in this order: two new CL_AGTS columns, the drop of
            ' dbo.V_ADRESSE, the rewritten sp_SPTBCH_V_CL_AGTS, and the recreated view. Any new
            ' CL_AGTS or ADR column that the view selects has to be queued before the CREATE VIEW
            ' at the end of that helper.
            Maj_CL_AGTS()
        End Sub

#End Region

#Region "Pour gérer les différents changements"

        Private Sub Maj_CL_UL()
            ' Balman is queued before the procedure that references it is altered. Reversing these
            ' two steps would make the ALTER PROCEDURE fail.
            EnqueueCreateColumn("belterex", "CL_UL", "Balman", "bit", True, False, "0")
            ' Departement and Cheptel are derived from the unit code. A 13-character UL
            ' '1234567890123' stores '12' and '12345678'.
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
 "      @Dagents int," & Environment.NewLine &
 "      @Balman varchar(1)" & Environment.NewLine &
 "AS" & Environment.NewLine &
 "BEGIN" & Environment.NewLine &
 "" & Environment.NewLine &
 "     IF (@AdhCIA IS NULL) SET @AdhCIA=0;" & Environment.NewLine &
 "     IF (@CodCLEF IS NULL) SET @CodCLEF=0;" & Environment.NewLine &
 "     IF (@NePasFacturer IS NULL) SET @NePasFacturer=0;" & Environment.NewLine &
 "     IF (@Dagents IS NULL) SET @Dagents=0;" & Environment.NewLine &
 "     IF (@Balman IS NULL) SET @Balman=0;" & Environment.NewLine &
 "" & Environment.NewLine &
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
 "            Dagents," & Environment.NewLine &
 "            Balman)" & Environment.NewLine &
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
 "            @Dagents," & Environment.NewLine &
 "            @Balman)" & Environment.NewLine &
 "" & Environment.NewLine &
 "END")
        End Sub

        ''' <summary>
        ''' Columns, drop of the view, procedure, recreated view: this order lets each statement
        ''' find what it references.
        ''' </summary>
        Private Sub Maj_CL_AGTS()
            ' TypAgt and RespSect are both varchar(1), and the procedure below passes them through
            ' unchanged. In that procedure, an @Actif of 'ACTIF' gives 1 and 'NON ACTIF' gives 0;
            ' any other text, including a different case under a case-sensitive collation, leaves
            ' @bActif NULL, and that NULL is inserted. Departement comes from the first two
            ' characters of @LibRegion, not from a unit code. Because @Dept is char(2), a
            ' LibRegion of 'X' stores 'X ' and an empty LibRegion stores two spaces. Only a NULL
            ' LibRegion becomes '??'.
            EnqueueCreateColumn("belterex", "CL_AGTS", "TypAgt", "varchar(1)", True)
            ' Agents appear in V_ADRESSE only when their Departement is '67', which means their
            ' @LibRegion began with those two characters when they were inserted. The agent branch
            ' fills the same shape as ADR. CpCheptel is the constant 'FR', TDFin is NULL, and
            ' Cheptel is 'CL' plus SectCL, so SectCL '012' gives 'CL012' and a NULL SectCL gives a
            ' NULL Cheptel under the default null-concatenation setting. SCHEMABINDING requires
            ' the two-part table names and explicit column lists used here. It also blocks
            ' altering or dropping any CL_AGTS or ADR column the view uses while the view exists.
            EnqueueCreateColumn("belterex", "CL_AGTS", "RespSect", "varchar(1)", True)
            ' The view must be dropped before it is recreated further down, because CREATE VIEW
            ' fails when dbo.V_ADRESSE already exists.
            EnqueueDropView("dbo.V_ADRESSE", True)
            ' The procedure inserts into TypAgt and RespSect, so it is altered only after those
            ' columns are queued. SQL Server rejects unknown columns of an existing table when the
            ' procedure is compiled.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_AGTS" & Environment.NewLine &
"      @Actif varchar(9)," & Environment.NewLine &
"      @Adr1 varchar(30)," & Environment.NewLine &
"      @Adr2 varchar(30)," & Environment.NewLine &
"      @Autres varchar(20)," & Environment.NewLine &
"      @Civ varchar(4)," & Environment.NewLine &
"      @Commune varchar(30)," & Environment.NewLine &
"      @Copost varchar(5)," & Environment.NewLine &
"      @Email varchar(50)," & Environment.NewLine &
"      @Fax varchar(20)," & Environment.NewLine &
"      @Lacto int," & Environment.NewLine &
"      @Libsec varchar(30)," & Environment.NewLine &
"      @Nom varchar(30)," & Environment.NewLine &
"      @SectCL varchar(3)," & Environment.NewLine &
"      @Tel1 varchar(20)," & Environment.NewLine &
"      @Tel2 varchar(20)," & Environment.NewLine &
"      @Region varchar(3)," & Environment.NewLine &
"      @LibRegion varchar(35)," & Environment.NewLine &
"      @TypAgt varchar(1)," & Environment.NewLine &
"      @RespSect varchar(1)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"" & Environment.NewLine &
 "     DECLARE @bActif bit;" & Environment.NewLine &
 "" & Environment.NewLine &
 "     IF (@Actif='ACTIF') SET @bActif=1;" & Environment.NewLine &
 "     IF (@Actif='NON ACTIF') SET @bActif=0;" & Environment.NewLine &
 "" & Environment.NewLine &
 "     DECLARE @Dept char(2);" & Environment.NewLine &
 "     SELECT @Dept=LEFT(@LibRegion, 2);" & Environment.NewLine &
 "     IF (@Dept IS NULL) SET @Dept='??';" & Environment.NewLine &
 "" & Environment.NewLine &
"     INSERT INTO belterex.CL_AGTS" & Environment.NewLine &
"           (Actif," & Environment.NewLine &
"            Adr1," & Environment.NewLine &
"            Adr2," & Environment.NewLine &
"            Autres," & Environment.NewLine &
"            Civ," & Environment.NewLine &
"            Commune," & Environment.NewLine &
"            Copost," & Environment.NewLine &
"            Email," & Environment.NewLine &
"            Fax," & Environment.NewLine &
"            Lacto," & Environment.NewLine &
"            Libsec," & Environment.NewLine &
"            Nom," & Environment.NewLine &
"            SectCL," & Environment.NewLine &
"            Tel1," & Environment.NewLine &
"            Tel2," & Environment.NewLine &
"            Departement," & Environment.NewLine &
"            Region," & Environment.NewLine &
"            LibRegion," & Environment.NewLine &
"            TypAgt," & Environment.NewLine &
"            RespSect)" & Environment.NewLine &
"     VALUES" & Environment.NewLine &
"           (@bActif," & Environment.NewLine &
"            @Adr1," & Environment.NewLine &
"            @Adr2," & Environment.NewLine &
"            @Autres," & Environment.NewLine &
"            @Civ," & Environment.NewLine &
"            @Commune," & Environment.NewLine &
"            @Copost," & Environment.NewLine &
"            @Email," & Environment.NewLine &
"            @Fax," & Environment.NewLine &
"            @Lacto," & Environment.NewLine &
"            @Libsec," & Environment.NewLine &
"            @Nom," & Environment.NewLine &
"            @SectCL," & Environment.NewLine &
"            @Tel1," & Environment.NewLine &
"            @Tel2," & Environment.NewLine &
"            @Dept," & Environment.NewLine &
"            @Region," & Environment.NewLine &
"            @LibRegion," & Environment.NewLine &
"            @TypAgt," & Environment.NewLine &
"            @RespSect);" & Environment.NewLine &
"" & Environment.NewLine &
"END")


            ' UNION rather than UNION ALL removes rows that are identical in agents and addresses,
            ' so a duplicated entry appears once. Both branches must keep the same column count
            ' and order.
            EnqueueWithInfo("CREATE VIEW dbo.V_ADRESSE" & Environment.NewLine &
            "WITH SCHEMABINDING" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "SELECT 'FR' AS CpCheptel," & Environment.NewLine &
            "       'CL' + SectCL AS Cheptel," & Environment.NewLine &
            "       Civ AS Civil," & Environment.NewLine &
            "       Nom AS Nom," & Environment.NewLine &
            "       Tel1 AS Tel1," & Environment.NewLine &
            "       Tel2 AS Tel2," & Environment.NewLine &
            "       Fax AS Fax," & Environment.NewLine &
            "       Adr1 AS Adresse," & Environment.NewLine &
            "       Adr2 AS Adresse2," & Environment.NewLine &
            "       Copost AS CPostal," & Environment.NewLine &
            "       Commune AS Commune," & Environment.NewLine &
            "       NULL AS TDFin" & Environment.NewLine &
            "FROM belterex.CL_AGTS WHERE Departement='67'" & Environment.NewLine &
            "UNION" & Environment.NewLine &
            "SELECT CpCheptel," & Environment.NewLine &
            "       Cheptel," & Environment.NewLine &
            "       Civil," & Environment.NewLine &
            "       Nom," & Environment.NewLine &
            "       Tel1," & Environment.NewLine &
            "       Tel2," & Environment.NewLine &
            "       Fax," & Environment.NewLine &
            "       Adresse," & Environment.NewLine &
            "       Adresse2," & Environment.NewLine &
            "       CPostal," & Environment.NewLine &
            "       Commune," & Environment.NewLine &
            "       TDFin" & Environment.NewLine &
            "FROM belterex.ADR WHERE Departement='67'")
        End Sub

#End Region

    End Class

End Namespace
