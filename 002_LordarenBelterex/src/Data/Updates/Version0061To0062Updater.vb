Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Moves the schema from version 61 to 62. It adds the electronic-tagging date to herds and to
    ''' their mirror, and extends the herd insert procedure to write it.
    ''' </summary>
    Friend NotInheritable Class Version0061To0062Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments and passes the base class three things: the worker returned by
        ''' BelterexDataWorker.NewInstance, a BelterexDataChecker created new for this updater, and
        ''' the version pair. The class is Friend, so this Public constructor can only be reached
        ''' from inside its own assembly. Because the class is NotInheritable, no subclass can hand
        ''' the base class different values through it.
        ''' </summary>
        Public Sub New()
            ' The two numbers are the schema versions before and after this step, matching the
            ' class name.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 61, 62)
        End Sub

        ''' <summary>
        ''' The columns must exist before the procedure is altered. SQL Server checks the column
        ''' names of an INSERT into an existing table when the procedure is compiled, so an ALTER
        ''' naming a missing TDElectro would fail.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' TDElectro is stored as a datetime on the herd table.
            EnqueueCreateColumn("belterex", "CHS", "TDElectro", "Datetime", False)
            ' The mirror keeps the same value as text, in varchar(30), so it is not a datetime
            ' there.
            EnqueueCreateColumn("icmirroir", "V_CHS", "TDElectro", "varchar(30)", False)

            ' ALTER PROCEDURE requires sp_SPTBCH_V_CHS to exist already at version 61. The INSERT
            ' column list and the VALUES list are matched by position, not by name. Any column
            ' added later must go at the same place in both lists, as TDElectro does at the end of
            ' each. Every date parameter arrives as text and is turned into a datetime with
            ' CONVERT style 102, which reads the yyyy.mm.dd form. A NULL parameter converts to
            ' NULL. Text that style 102 cannot parse raises a conversion error, and the whole
            ' insert fails rather than storing a partial row. @TDElectro is varchar(20), so longer
            ' text is cut to 20 characters before conversion.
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
                            "       @FabN98 varchar(20)," & Environment.NewLine &
                            "       @TDElectro varchar(20)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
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
                            "          FabN98," & Environment.NewLine &
                            "          TDElectro)" & Environment.NewLine &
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
                            "          @FabN98," & Environment.NewLine &
                            "          CONVERT(datetime, @TDElectro, 102));" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub
    End Class
End Namespace
