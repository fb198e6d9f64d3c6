Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Moves the schema from 59 to 60. It adds the FabR2 and FabN98 columns to belterex.CHS and
    ''' icmirroir.V_CHS, then redefines the CHS insert procedure to fill them.
    ''' </summary>
    Friend NotInheritable Class Version0059To0060Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' The constructor takes no arguments and keeps no fields of its own, so everything this
        ''' step uses is handed to the base here: a worker from BelterexDataWorker.NewInstance, a
        ''' new BelterexDataChecker created for this updater, and 59 and 60, which the class summary
        ''' names as the schema versions before and after this step. Changing either number changes
        ''' which schema version this updater applies to and which version it leaves behind.
        ''' </summary>
        Public Sub New()
            ' 59 and 60 continue from the 58-to-59 step.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 59, 60)
        End Sub


        ''' <summary>
        ''' The columns must be created before the ALTER PROCEDURE below. SQL Server checks the
        ''' column names of an existing table when the procedure is compiled, so an insert naming
        ''' FabR2 or FabN98 fails if those columns are not there yet.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' FabR2 and FabN98 use varchar(20) here, in icmirroir.V_CHS and as procedure
            ' parameters. Widening one means widening all of these places. Otherwise a longer
            ' value is cut to 20 characters when it passes through the procedure parameter.
            EnqueueCreateColumn("belterex", "CHS", "FabR2", "varchar(20)", False)
            ' Of the commands queued in this method, the ALTER PROCEDURE below names only
            ' belterex.CHS, so these two calls for belterex.CHS are the ones it depends on. Each
            ' column gets its own queued command, with the same type string and the same False
            ' flag as FabR2. A value longer than 20 characters, for example one of 25, keeps only
            ' its first 20 on the way through @FabN98.
            EnqueueCreateColumn("belterex", "CHS", "FabN98", "varchar(20)", False)

            ' The mirror gets the same two columns with the same type so both stay in step. The
            ' procedure below writes only to belterex.CHS, so nothing here fills the mirror's new
            ' columns.
            EnqueueCreateColumn("icmirroir", "V_CHS", "FabR2", "varchar(20)", False)
            ' The four column calls differ only in schema, table and column name. Any change to
            ' the type string or to the final False flag made for belterex.CHS has to be repeated
            ' here for the mirror. No statement in this method references icmirroir.V_CHS after
            ' these two calls, so this placement is not needed for the procedure to compile. Only
            ' the two belterex.CHS columns must come before the ALTER PROCEDURE.
            EnqueueCreateColumn("icmirroir", "V_CHS", "FabN98", "varchar(20)", False)

            ' The new @FabR2 and @FabN98 parameters have no default, so every caller must now pass
            ' them; a call written for the previous parameter list fails. The column list and the
            ' VALUES list hold 66 entries in the same order. A column added to one must go at the
            ' same position in the other, or values land in the wrong columns without any error
            ' when the types happen to convert. Date parameters arrive as text, and CONVERT with
            ' style 102 reads them as yyyy.mm.dd. NULL stays NULL, and text that cannot be read as
            ' a date fails the whole insert. Bit parameters store any non-zero value as 1. The
            ' procedure inserts without checking for an existing row for the same herd, so whether
            ' a duplicate is refused depends only on the table's own keys. @Electro, @FabR2 and
            ' @FabN98 are stored exactly as passed, with no conversion.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CHS" & Environment.NewLine &
                            "       @CpCheptel char(2)," & Environment.NewLine &
                            "       @Cheptel char(8)," & Environment.NewLine &
                            "       @AdhCCBV bit," & Environment.NewLine &
                            "       @AdhFil bit," & Environment.NewLine &
                            "       @AdhCIA bit," & Environment.NewLine &
                            "       @AdhGDS bit," & Environment.NewLine &
                            "       @AtelEngr bit," & Environment.NewLine &
                            "       @ProdComm bit," & Environment.NewLine &
                            "       @ProdEmb bit," & Environment.NewLine &
                            "       @GenVia bit," & Environment.NewLine &
                            "       @GenLai bit," & Environment.NewLine &
                            "       @ProdRepro bit," & Environment.NewLine &
                            "       @NaisEngr bit," & Environment.NewLine &
                            "       @VacLai bit," & Environment.NewLine &
                            "       @VeauSSMer bit," & Environment.NewLine &
                            "       @VeauSev bit," & Environment.NewLine &
                            "       @Upra1 nvarchar(2)," & Environment.NewLine &
                            "       @RespIden bit," & Environment.NewLine &
                            "       @CaprinLai bit," & Environment.NewLine &
                            "       @CaprinVia bit," & Environment.NewLine &
                            "       @Chevaux bit," & Environment.NewLine &
                            "       @AviCuni bit," & Environment.NewLine &
                            "       @Apicult bit," & Environment.NewLine &
                            "       @Piscicult bit," & Environment.NewLine &
                            "       @TDFin nvarchar(30)," & Environment.NewLine &
                            "       @TDCrea nvarchar(30)," & Environment.NewLine &
                            "       @FlagDAB bit," & Environment.NewLine &
                            "       @Habilit bit," & Environment.NewLine &
                            "       @AdhCL bit," & Environment.NewLine &
                            "       @NumComp int," & Environment.NewLine &
                            "       @OvinLai bit," & Environment.NewLine &
                            "       @OvinVia bit," & Environment.NewLine &
                            "       @PorcEngr bit," & Environment.NewLine &
                            "       @PorcNaisEng bit," & Environment.NewLine &
                            "       @PorcNais bit," & Environment.NewLine &
                            "       @VeauBouc bit," & Environment.NewLine &
                            "       @NaisBrout bit," & Environment.NewLine &
                            "       @NumVeto nvarchar(6)," & Environment.NewLine &
                            "       @Agenthabit nvarchar(8)," & Environment.NewLine &
                            "       @AgentVisite nvarchar(8)," & Environment.NewLine &
                            "       @Clerib nvarchar(2)," & Environment.NewLine &
                            "       @Banque nvarchar(5)," & Environment.NewLine &
                            "       @Guichet nvarchar(5)," & Environment.NewLine &
                            "       @NoCompte nvarchar(11)," & Environment.NewLine &
                            "       @DerNumFolEdi int," & Environment.NewLine &
                            "       @DerNumFolSai int," & Environment.NewLine &
                            "       @TDaAniLivBov nvarchar(10)," & Environment.NewLine &
                            "       @TDaDerEdiLivBov nvarchar(10)," & Environment.NewLine &
                            "       @CodEdiRecap bit," & Environment.NewLine &
                            "       @TypeRecap char(1)," & Environment.NewLine &
                            "       @TDaAniListe  nvarchar(10)," & Environment.NewLine &
                            "       @TDaDerEdiListe nvarchar(10)," & Environment.NewLine &
                            "       @IndMarq nvarchar(7)," & Environment.NewLine &
                            "       @LambX nvarchar(10)," & Environment.NewLine &
                            "       @LambY nvarchar(10)," & Environment.NewLine &
                            "       @LambRef nvarchar(10)," & Environment.NewLine &
                            "       @TypExp char(2)," & Environment.NewLine &
                            "       @GrpV nvarchar(2)," & Environment.NewLine &
                            "       @MdpNet nvarchar(15)," & Environment.NewLine &
                            "       @BovPens bit," & Environment.NewLine &
                            "       @GerBovLait bit," & Environment.NewLine &
                            "       @GerBovVian bit," & Environment.NewLine &
                            "       @GerBovEngr bit," & Environment.NewLine &
                            "       @GerBovRepr bit," & Environment.NewLine &
                            "       @GerBovComm bit," & Environment.NewLine &
                            "       @GerBovVeauSev bit," & Environment.NewLine &
                            "       @GerBovVeauBou bit," & Environment.NewLine &
                            "       @GerBovPens bit," & Environment.NewLine &
                            "       @GerPorEngr bit," & Environment.NewLine &
                            "       @GerPorNais bit," & Environment.NewLine &
                            "       @GerCaprin bit," & Environment.NewLine &
                            "       @GerOvin bit," & Environment.NewLine &
                            "       @GerChevaux bit," & Environment.NewLine &
                            "       @GerAviCuni bit," & Environment.NewLine &
                            "       @GerApiCult bit," & Environment.NewLine &
                            "       @GerPiscicult bit," & Environment.NewLine &
                            "       @TDContratDet varchar(10)," & Environment.NewLine &
                            "       @HabilR2 bit," & Environment.NewLine &
                            "       @Electro varchar(3)," & Environment.NewLine &
                            "       @TDContratCPB varchar(10)," & Environment.NewLine &
                            "       @FabR2 varchar(20)," & Environment.NewLine &
                            "       @FabN98 varchar(20)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "     INSERT INTO belterex.CHS" & Environment.NewLine &
                            "         (CpCheptel," & Environment.NewLine &
                            "          Cheptel," & Environment.NewLine &
                            "          AdhCCBV," & Environment.NewLine &
                            "          AdhFil," & Environment.NewLine &
                            "          AdhCIA," & Environment.NewLine &
                            "          AdhGDS," & Environment.NewLine &
                            "          AtelEngr," & Environment.NewLine &
                            "          ProdComm," & Environment.NewLine &
                            "          ProdEmb," & Environment.NewLine &
                            "          GenVia," & Environment.NewLine &
                            "          GenLai," & Environment.NewLine &
                            "          ProdRepro," & Environment.NewLine &
                            "          NaisEngr," & Environment.NewLine &
                            "          VacLai," & Environment.NewLine &
                            "          VeauSSMer," & Environment.NewLine &
                            "          VeauSev," & Environment.NewLine &
                            "          Upra1," & Environment.NewLine &
                            "          RespIden," & Environment.NewLine &
                            "          CaprinLai," & Environment.NewLine &
                            "          CaprinVia," & Environment.NewLine &
                            "          Chevaux," & Environment.NewLine &
                            "          AviCuni," & Environment.NewLine &
                            "          Apicult," & Environment.NewLine &
                            "          Piscicult," & Environment.NewLine &
                            "          TDFin," & Environment.NewLine &
                            "          TDCrea," & Environment.NewLine &
                            "          FlagDAB," & Environment.NewLine &
                            "          Habilit," & Environment.NewLine &
                            "          AdhCL," & Environment.NewLine &
                            "          NumComp," & Environment.NewLine &
                            "          OvinLai," & Environment.NewLine &
                            "          OvinVia," & Environment.NewLine &
                            "          PorcEngr," & Environment.NewLine &
                            "          PorcNaisEng," & Environment.NewLine &
                            "          PorcNais," & Environment.NewLine &
                            "          VeauBouc," & Environment.NewLine &
                            "          NaisBrout," & Environment.NewLine &
                            "          NumVeto," & Environment.NewLine &
                            "          Agenthabit," & Environment.NewLine &
                            "          AgentVisite," & Environment.NewLine &
                            "          Clerib," & Environment.NewLine &
                            "          Banque," & Environment.NewLine &
                            "          Guichet," & Environment.NewLine &
                            "          NoCompte," & Environment.NewLine &
                            "          DerNumFolEdi," & Environment.NewLine &
                            "          DerNumFolSai," & Environment.NewLine &
                            "          TDaAniLivBov," & Environment.NewLine &
                            "          TDaDerEdiLivBov," & Environment.NewLine &
                            "          CodEdiRecap," & Environment.NewLine &
                            "          TypeRecap," & Environment.NewLine &
                            "          TDaAniListe," & Environment.NewLine &
                            "          TDaDerEdiListe," & Environment.NewLine &
                            "          IndMarq," & Environment.NewLine &
                            "          LambX," & Environment.NewLine &
                            "          LambY," & Environment.NewLine &
                            "          LambRef," & Environment.NewLine &
                            "          TypExp," & Environment.NewLine &
                            "          GrpV," & Environment.NewLine &
                            "          MdpNet," & Environment.NewLine &
                            "          BovPens," & Environment.NewLine &
                            "          TDContratDet," & Environment.NewLine &
                            "          HabilR2," & Environment.NewLine &
                            "          Electro," & Environment.NewLine &
                            "          TDContratCPB," & Environment.NewLine &
                            "          FabR2," & Environment.NewLine &
                            "          FabN98)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "         (@CpCheptel," & Environment.NewLine &
                            "          @Cheptel," & Environment.NewLine &
                            "          @AdhCCBV," & Environment.NewLine &
                            "          @AdhFil," & Environment.NewLine &
                            "          @AdhCIA," & Environment.NewLine &
                            "          @AdhGDS," & Environment.NewLine &
                            "          @AtelEngr," & Environment.NewLine &
                            "          @ProdComm," & Environment.NewLine &
                            "          @ProdEmb," & Environment.NewLine &
                            "          @GenVia," & Environment.NewLine &
                            "          @GenLai," & Environment.NewLine &
                            "          @ProdRepro," & Environment.NewLine &
                            "          @NaisEngr," & Environment.NewLine &
                            "          @VacLai," & Environment.NewLine &
                            "          @VeauSSMer," & Environment.NewLine &
                            "          @VeauSev," & Environment.NewLine &
                            "          @Upra1," & Environment.NewLine &
                            "          @RespIden," & Environment.NewLine &
                            "          @CaprinLai," & Environment.NewLine &
                            "          @CaprinVia," & Environment.NewLine &
                            "          @Chevaux," & Environment.NewLine &
                            "          @AviCuni," & Environment.NewLine &
                            "          @Apicult," & Environment.NewLine &
                            "          @Piscicult," & Environment.NewLine &
                            "          CONVERT(datetime, @TDFin, 102)," & Environment.NewLine &
                            "          CONVERT(datetime, @TDCrea, 102)," & Environment.NewLine &
                            "          @FlagDAB," & Environment.NewLine &
                            "          @Habilit," & Environment.NewLine &
                            "          @AdhCL," & Environment.NewLine &
                            "          @NumComp," & Environment.NewLine &
                            "          @OvinLai," & Environment.NewLine &
                            "          @OvinVia," & Environment.NewLine &
                            "          @PorcEngr," & Environment.NewLine &
                            "          @PorcNaisEng," & Environment.NewLine &
                            "          @PorcNais," & Environment.NewLine &
                            "          @VeauBouc," & Environment.NewLine &
                            "          @NaisBrout," & Environment.NewLine &
                            "          @NumVeto," & Environment.NewLine &
                            "          @Agenthabit," & Environment.NewLine &
                            "          @AgentVisite," & Environment.NewLine &
                            "          @Clerib," & Environment.NewLine &
                            "          @Banque," & Environment.NewLine &
                            "          @Guichet," & Environment.NewLine &
                            "          @NoCompte," & Environment.NewLine &
                            "          @DerNumFolEdi," & Environment.NewLine &
                            "          @DerNumFolSai," & Environment.NewLine &
                            "          CONVERT(datetime, @TDaAniLivBov, 102)," & Environment.NewLine &
                            "          CONVERT(datetime, @TDaDerEdiLivBov, 102)," & Environment.NewLine &
                            "          @CodEdiRecap," & Environment.NewLine &
                            "          @TypeRecap," & Environment.NewLine &
                            "          CONVERT(datetime, @TDaAniListe, 102)," & Environment.NewLine &
                            "          CONVERT(datetime, @TDaDerEdiListe, 102)," & Environment.NewLine &
                            "          @IndMarq," & Environment.NewLine &
                            "          @LambX," & Environment.NewLine &
                            "          @LambY," & Environment.NewLine &
                            "          @LambRef," & Environment.NewLine &
                            "          @TypExp," & Environment.NewLine &
                            "          @GrpV," & Environment.NewLine &
                            "          @MdpNet," & Environment.NewLine &
                            "          @BovPens," & Environment.NewLine &
                            "          CONVERT(datetime, @TDContratDet, 102)," & Environment.NewLine &
                            "          @HabilR2," & Environment.NewLine &
                            "          @Electro," & Environment.NewLine &
                            "          CONVERT(datetime, @TDContratCPB, 102)," & Environment.NewLine &
                            "          @FabR2," & Environment.NewLine &
                            "          @FabN98);" & Environment.NewLine & Environment.NewLine &
                            "END")
        End Sub

    End Class

End Namespace
