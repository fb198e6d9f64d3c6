Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Upgrade step that takes the database from schema version 32 to 33 by queuing SQL statements.
    ''' Several statements need objects made by earlier ones: new columns come before the
    ''' procedures, indexes and schema-bound views that name them, and a base view comes before the
    ''' view that selects from it. Keep the entries in this order.
    ''' </summary>
    Friend NotInheritable Class Version0032To0033Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' The data worker and checker go to the base class with the from and to versions, 32 and
        ''' 33. These two numbers must stay in step with the class name.
        ''' </summary>
        Public Sub New()
            ' MyBase.New has to be the first statement of a Visual Basic constructor, so these
            ' arguments are built inline rather than prepared in earlier statements. They are
            ' positional: worker, checker, from version, then to version. A new
            ' BelterexDataChecker is created for each instance of this updater, while the worker
            ' comes from BelterexDataWorker.NewInstance. Putting 33 before 32 would pass the wrong
            ' pair to the base class without any compile error, since both are plain integer
            ' literals.
            MyBase.New(
                BelterexDataWorker.NewInstance(),
                New BelterexDataChecker(),
                32,
                33
            )

        End Sub


#Region "Overrides"


        ''' <summary>
        ''' Queues the whole 32-to-33 change set, in this order: new CHS columns and its two import
        ''' procedures, a computed COF column, SKB columns, indexes, procedures and views, then BOV
        ''' indexes, a new BOV search procedure and a rebuilt V_VELAGES. ALTER PROCEDURE and ALTER
        ''' VIEW entries need the object to exist already. A plain CREATE fails when the object is
        ''' already there, which is why some CREATE entries have a drop just before them.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            '
            ' Table CHS
            '
            Enqueue("ALTER TABLE belterex.CHS ADD HabilR2 bit NULL;")
            ' HabilR2, Electro and TDContratCPB must be added before sp_SPTBCH_V_CHS is altered.
            ' Its INSERT names them, and SQL Server rejects a procedure that names a missing
            ' column of an existing table. Only HabilR2 is later turned from NULL to 0 by
            ' sp_SPTBAF_V_CHS. Electro and TDContratCPB keep whatever the import wrote. In
            ' sp_SPTBAF_V_CHS, all the NULL-to-0 bit updates run before the derived fields are
            ' computed. A NULL never compares equal to '0', so a row with a NULL AdhCL, AdhCCBV or
            ' AdhHCP would match none of the Categorie rules. AdhHCP is set to 1 before Categorie
            ' is computed, so the 'HCP' rule sees it. The resulting categories are: AdhCL 1 only
            ' gives 'CPL', AdhCCBV 1 only gives 'CPV', both give 'CPLV', and neither, with a
            ' bovine activity flag set, gives 'HCP'. CodeINSEE is taken from the first five
            ' characters of Cheptel, so '12345678' gives '12345'.
            Enqueue("ALTER TABLE belterex.CHS ADD Electro varchar(3) NULL;")
            ' The import procedure takes TDContratCPB as varchar(10) and converts it with style
            ' 102, which reads yyyy.mm.dd text. It follows the same pattern as TDContratDet and
            ' the other date parameters. A NULL parameter stores NULL.
            Enqueue("ALTER TABLE belterex.CHS ADD TDContratCPB datetime NULL;")

            '
            ' Procedure sp_SPTBCH_V_CHS
            '
            EnqueueWithInfo(
                "ALTER PROCEDURE belterex.sp_SPTBCH_V_CHS" + Environment.NewLine +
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
                "       @TDContratDet varchar(10)," + Environment.NewLine +
                "       @HabilR2 bit," + Environment.NewLine +
                "       @Electro varchar(3)," + Environment.NewLine +
                "       @TDContratCPB varchar(10)" + Environment.NewLine +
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
                "          TDContratDet," + Environment.NewLine +
                "          HabilR2," + Environment.NewLine +
                "          Electro," + Environment.NewLine +
                "          TDContratCPB)" + Environment.NewLine +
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
                "          CONVERT(datetime, @TDContratDet, 102)," + Environment.NewLine +
                "          @HabilR2," + Environment.NewLine +
                "          @Electro," + Environment.NewLine +
                "          CONVERT(datetime, @TDContratCPB, 102));" + Environment.NewLine +
                Environment.NewLine +
                "END"
            )

            '
            ' Procédure sp_SPTBAF_V_CHS
            '
            EnqueueWithInfo(
                "ALTER PROCEDURE belterex.sp_SPTBAF_V_CHS" + Environment.NewLine +
                "AS" + Environment.NewLine +
                "BEGIN" + Environment.NewLine +
                Environment.NewLine +
                "  /* Nettoyage des valeurs 'null' dans les champs de type 'bit' */" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.AdhCCBV=0" + Environment.NewLine +
                "  WHERE belterex.CHS.AdhCCBV IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.AdhFil=0" + Environment.NewLine +
                "  WHERE belterex.CHS.AdhFil IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.AdhCIA=0" + Environment.NewLine +
                "  WHERE belterex.CHS.AdhCIA IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.AdhGDS=0" + Environment.NewLine +
                "  WHERE belterex.CHS.AdhGDS IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.AtelEngr=0" + Environment.NewLine +
                "  WHERE belterex.CHS.AtelEngr IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.ProdComm=0" + Environment.NewLine +
                "  WHERE belterex.CHS.ProdComm IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.ProdEmb=0" + Environment.NewLine +
                "  WHERE belterex.CHS.ProdEmb IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.GenVia=0" + Environment.NewLine +
                "  WHERE belterex.CHS.GenVia IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.GenLai=0" + Environment.NewLine +
                "  WHERE belterex.CHS.GenLai IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.ProdRepro=0" + Environment.NewLine +
                "  WHERE belterex.CHS.ProdRepro IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.NaisEngr=0" + Environment.NewLine +
                "  WHERE belterex.CHS.NaisEngr IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.VacLai=0" + Environment.NewLine +
                "  WHERE belterex.CHS.VacLai IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.VeauSSMer=0" + Environment.NewLine +
                "  WHERE belterex.CHS.VeauSSMer IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.VeauSev=0" + Environment.NewLine +
                "  WHERE belterex.CHS.VeauSev IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.CaprinLai=0" + Environment.NewLine +
                "  WHERE belterex.CHS.CaprinLai IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.CaprinVia=0" + Environment.NewLine +
                "  WHERE belterex.CHS.CaprinVia IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.Chevaux=0" + Environment.NewLine +
                "  WHERE belterex.CHS.Chevaux IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.AviCuni=0" + Environment.NewLine +
                "  WHERE belterex.CHS.AviCuni IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.Apicult=0" + Environment.NewLine +
                "  WHERE belterex.CHS.Apicult IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.Piscicult=0" + Environment.NewLine +
                "  WHERE belterex.CHS.Piscicult IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.FlagDAB=0" + Environment.NewLine +
                "  WHERE belterex.CHS.FlagDAB IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.AdhCL=0" + Environment.NewLine +
                "  WHERE belterex.CHS.AdhCL IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.OvinLai=0" + Environment.NewLine +
                "  WHERE belterex.CHS.OvinLai IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.OvinVia=0" + Environment.NewLine +
                "  WHERE belterex.CHS.OvinVia IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.PorcEngr=0" + Environment.NewLine +
                "  WHERE belterex.CHS.PorcEngr IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.PorcNaisEng=0" + Environment.NewLine +
                "  WHERE belterex.CHS.PorcNaisEng IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.PorcNais=0" + Environment.NewLine +
                "  WHERE belterex.CHS.PorcNais IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.VeauBouc=0" + Environment.NewLine +
                "  WHERE belterex.CHS.VeauBouc IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.NaisBrout=0" + Environment.NewLine +
                "  WHERE belterex.CHS.NaisBrout IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.CodEdiRecap=0" + Environment.NewLine +
                "  WHERE belterex.CHS.CodEdiRecap IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.BovPens=0" + Environment.NewLine +
                "  WHERE belterex.CHS.BovPens IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.TypeRecap=0" + Environment.NewLine +
                "  WHERE belterex.CHS.TypeRecap IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.RespIden=0" + Environment.NewLine +
                "  WHERE belterex.CHS.RespIden IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.Habilit=0" + Environment.NewLine +
                "  WHERE belterex.CHS.Habilit IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS" + Environment.NewLine +
                "  SET belterex.CHS.GrpV=NULL" + Environment.NewLine +
                "  WHERE ((belterex.CHS.GrpV='-0') OR (belterex.CHS.GrpV='00'));" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.AdhHCP=0" + Environment.NewLine +
                "  WHERE belterex.CHS.AdhHCP IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET" + Environment.NewLine +
                "  belterex.CHS.HabilR2=0" + Environment.NewLine +
                "  WHERE belterex.CHS.HabilR2 IS NULL;" + Environment.NewLine +
                Environment.NewLine +
                "  /* Mise à jour des Champs Calulés sur la table */" + Environment.NewLine +
                "  UPDATE belterex.CHS" + Environment.NewLine +
                "  SET belterex.CHS.CodeINSEE = left(belterex.CHS.Cheptel,5);" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET belterex.CHS.GrBovins = 1" + Environment.NewLine +
                "  WHERE (belterex.CHS.AtelEngr='1')" + Environment.NewLine +
                "  OR (belterex.CHS.ProdComm='1')" + Environment.NewLine +
                "  OR (belterex.CHS.ProdEmb='1')" + Environment.NewLine +
                "  OR (belterex.CHS.GenVia='1')" + Environment.NewLine +
                "  OR (belterex.CHS.GenLai='1')" + Environment.NewLine +
                "  OR (belterex.CHS.ProdRepro='1')" + Environment.NewLine +
                "  OR (belterex.CHS.NaisEngr='1')" + Environment.NewLine +
                "  OR (belterex.CHS.VacLai='1')" + Environment.NewLine +
                "  OR (belterex.CHS.NaisBrout='1')" + Environment.NewLine +
                "  OR (belterex.CHS.VeauBouc='1')" + Environment.NewLine +
                "  OR (belterex.CHS.VeauSev='1')" + Environment.NewLine +
                "  OR (belterex.CHS.VeauSSMer='1')" + Environment.NewLine +
                "  OR (belterex.CHS.BovPens='1');" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET belterex.CHS.GrOvins = 1" + Environment.NewLine +
                "  WHERE (belterex.CHS.OvinLai='1')" + Environment.NewLine +
                "  OR (belterex.CHS.OvinVia='1');" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET belterex.CHS.GrCaprins = 1" + Environment.NewLine +
                "  WHERE (belterex.CHS.CaprinLai='1')" + Environment.NewLine +
                "  OR (belterex.CHS.CaprinVia='1');" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET belterex.CHS.GrOvins = 1" + Environment.NewLine +
                "  WHERE (belterex.CHS.OvinLai='1')" + Environment.NewLine +
                "  OR (belterex.CHS.OvinVia='1');" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET belterex.CHS.GrPorcins = 1" + Environment.NewLine +
                "  WHERE (belterex.CHS.PorcEngr='1')" + Environment.NewLine +
                "  OR (belterex.CHS.PorcNais='1')" + Environment.NewLine +
                "  OR (belterex.CHS.PorcNaisEng='1');" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET belterex.CHS.GrVolailleLapin = 1" + Environment.NewLine +
                "  WHERE (belterex.CHS.AviCuni='1');" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET belterex.CHS.GrPisciculture = 1" + Environment.NewLine +
                "  WHERE (belterex.CHS.Piscicult='1');" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET belterex.CHS.GrApiculture = 1" + Environment.NewLine +
                "  WHERE (belterex.CHS.Apicult='1');" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET belterex.CHS.GrEquins = 1" + Environment.NewLine +
                "  WHERE (belterex.CHS.Chevaux='1');" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET belterex.CHS.AdhHCP = 1" + Environment.NewLine +
                "  WHERE ((belterex.CHS.AdhCL='0') AND (belterex.CHS.AdhCCBV='0') AND (belterex.CHS.GrBovins='1'));" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET belterex.CHS.Categorie = 'HCP'" + Environment.NewLine +
                "  WHERE ((belterex.CHS.AdhCL='0') AND (belterex.CHS.AdhCCBV='0') AND (belterex.CHS.AdhHCP='1'));" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET belterex.CHS.Categorie = 'CPL'" + Environment.NewLine +
                "  WHERE ((belterex.CHS.AdhCL='1') AND (belterex.CHS.AdhCCBV='0') AND (belterex.CHS.AdhHCP='0'));" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET belterex.CHS.Categorie = 'CPV'" + Environment.NewLine +
                "  WHERE ((belterex.CHS.AdhCL='0') AND (belterex.CHS.AdhCCBV='1') AND (belterex.CHS.AdhHCP='0'));" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.CHS SET belterex.CHS.Categorie = 'CPLV'" + Environment.NewLine +
                "  WHERE ((belterex.CHS.AdhCL='1') AND (belterex.CHS.AdhCCBV='1') AND (belterex.CHS.AdhHCP='0'));" + Environment.NewLine +
                Environment.NewLine +
                Environment.NewLine +
                "  /* Maj 68 */" + Environment.NewLine +
                "  EXEC belterex.FillTableSIG68;" + Environment.NewLine +
                Environment.NewLine +
                Environment.NewLine +
                "END"
            )


            '
            ' Table COF
            '
            Enqueue("ALTER TABLE belterex.COF ADD [CodeIEFabricant] AS CASE LEFT([NuCahCharg],1) WHEN 'X' THEN 'D' ELSE SUBSTRING([NuCahCharg],7,1) END PERSISTED;")
            ' CodeIEFabricant is computed from NuCahCharg: 'D' when NuCahCharg starts with 'X',
            ' otherwise its seventh character. So 'X123456...' gives 'D' and '123456A...' gives
            ' 'A'. A NULL NuCahCharg gives NULL. The column is persisted and must exist before
            ' this index is built on it. sp_SPTBAF_V_SKB joins SKB to CMO and COF on this value.
            ' It sets SKB.Fabriquant to 'A' where the code is 'A' and to 'R' where it is 'D', for
            ' TypeBou 4 rows.
            EnqueueCreateIndex("belterex.COF", "COF_idx2", "CodeIEFabricant", "INDEX")

            
            '
            ' Table SKB
            '
            Enqueue("ALTER TABLE belterex.SKB ADD CodRetour varchar(1) NULL;")
            ' CodRetour and Electro must exist before four later entries: the index on TDRetour
            ' and CodRetour, the index on Electro, the altered SKB import procedure, and the
            ' schema-bound views. All of them name these columns.
            Enqueue("ALTER TABLE belterex.SKB ADD Electro varchar(3) NULL;")

            ' SKB_idx9 is rebuilt under the same name with a wider key, so the old index is
            ' dropped first. Creating an index whose name already exists on the table would fail.
            EnqueueDropIndex("belterex.SKB", "SKB_idx9", True)
            ' The new key puts TDRetour first, so lookups by TDRetour alone can still use this
            ' index.
            EnqueueCreateIndex("belterex.SKB", "SKB_idx9", "TDRetour, CodRetour", "INDEX")
            ' In sp_SPTBAF_V_SKB, queued below, the statement order matters. TDAttribution is
            ' taken from TDaUtil when CodUtil is '5' and from TDLivr when CodUtil is NULL.
            ' Fabriquant is first set from COF through CMO, then overwritten for the listed Bovin
            ' ranges. Only after that is it copied from each TypeBou 4 row to the TypeBou 7 and 8
            ' rows with the same Bovin. Moving the copy earlier would give those rows the value
            ' from before the range updates.
            EnqueueCreateIndex("belterex.SKB", "SKB_idx13", "Electro", "INDEX")

            '
            ' Procédure sp_SPTBCH_V_SKB
            '
            EnqueueWithInfo(
                "ALTER PROCEDURE belterex.sp_SPTBCH_V_SKB" + Environment.NewLine +
                "       @CodUtil char(1)," + Environment.NewLine +
                "       @TDaUtil char(10)," + Environment.NewLine +
                "       @NuCom int," + Environment.NewLine +
                "       @NuCompRendu int," + Environment.NewLine +
                "       @NuEnt char(8)," + Environment.NewLine +
                "       @TypeBou char(1)," + Environment.NewLine +
                "       @Cheptel char(8)," + Environment.NewLine +
                "       @CpBovin varchar(2)," + Environment.NewLine +
                "       @Bovin varchar(12)," + Environment.NewLine +
                "       @NuSerie varchar(8)," + Environment.NewLine +
                "       @NuTrav varchar(4)," + Environment.NewLine +
                "       @CodReb char(1)," + Environment.NewLine +
                "       @TDComm varchar(10)," + Environment.NewLine +
                "       @TDLivr varchar(10)," + Environment.NewLine +
                "       @TDRetour varchar(10)," + Environment.NewLine +
                "       @NuComFab char(6)," + Environment.NewLine +
                "       @CodRetour varchar(1)," + Environment.NewLine +
                "       @Electro varchar(3)," + Environment.NewLine +
                "       @Departement varchar(2)" + Environment.NewLine +
                "AS" + Environment.NewLine +
                "BEGIN" + Environment.NewLine +
                Environment.NewLine +
                "     INSERT INTO belterex.SKB" + Environment.NewLine +
                "         (CodUtil," + Environment.NewLine +
                "          TDaUtil," + Environment.NewLine +
                "          NuCom," + Environment.NewLine +
                "          NuCompRendu," + Environment.NewLine +
                "          NuEnt," + Environment.NewLine +
                "          TypeBou," + Environment.NewLine +
                "          Cheptel," + Environment.NewLine +
                "          CpBovin," + Environment.NewLine +
                "          Bovin," + Environment.NewLine +
                "          NuSerie," + Environment.NewLine +
                "          NuTrav," + Environment.NewLine +
                "          CodReb," + Environment.NewLine +
                "          TDComm," + Environment.NewLine +
                "          TDLivr," + Environment.NewLine +
                "          TDRetour," + Environment.NewLine +
                "          NuComFab," + Environment.NewLine +
                "          CodRetour," + Environment.NewLine +
                "          Electro," + Environment.NewLine +
                "          Departement)" + Environment.NewLine +
                "     VALUES" + Environment.NewLine +
                "         (@CodUtil," + Environment.NewLine +
                "          CONVERT(datetime, @TDaUtil, 102)," + Environment.NewLine +
                "          @NuCom," + Environment.NewLine +
                "          @NuCompRendu," + Environment.NewLine +
                "          @NuEnt," + Environment.NewLine +
                "          @TypeBou," + Environment.NewLine +
                "          @Cheptel," + Environment.NewLine +
                "          @CpBovin," + Environment.NewLine +
                "          @Bovin," + Environment.NewLine +
                "          @NuSerie," + Environment.NewLine +
                "          @NuTrav," + Environment.NewLine +
                "          @CodReb," + Environment.NewLine +
                "          CONVERT(datetime, @TDComm, 102)," + Environment.NewLine +
                "          CONVERT(datetime, @TDLivr, 102)," + Environment.NewLine +
                "          CONVERT(datetime, @TDRetour, 102)," + Environment.NewLine +
                "          @NuComFab," + Environment.NewLine +
                "          @CodRetour," + Environment.NewLine +
                "          @Electro," + Environment.NewLine +
                "          @Departement);" + Environment.NewLine +
                Environment.NewLine +
                "END"
            )

            '
            ' Procédure sp_SPTBAF_V_SKB
            '
            EnqueueWithInfo(
                "ALTER PROCEDURE belterex.sp_SPTBAF_V_SKB" + Environment.NewLine +
                "AS" + Environment.NewLine +
                "BEGIN" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.SKB" + Environment.NewLine +
                "  SET belterex.SKB.TDAttribution = belterex.skb.TDaUtil" + Environment.NewLine +
                "  WHERE ((belterex.SKB.TypeBou='4') AND (belterex.skb.CodUtil='5'));" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.SKB" + Environment.NewLine +
                "  SET belterex.SKB.TDAttribution = belterex.SKB.TDLivr" + Environment.NewLine +
                "  WHERE ((belterex.SKB.TypeBou='4') AND (belterex.skb.CodUtil is null));" + Environment.NewLine +
                Environment.NewLine +
                "  /* BELTEREX - Mise à jour du fabriquant sur chaque ligne SKB de N98 commandé */" + Environment.NewLine +
                "  UPDATE belterex.SKB" + Environment.NewLine +
                "  SET belterex.SKB.Fabriquant = 'A'" + Environment.NewLine +
                "  FROM ((belterex.CMO INNER JOIN belterex.SKB ON ((belterex.CMO.NuCom = belterex.SKB.NuCom) AND (belterex.CMO.Departement = belterex.SKB.Departement)))" + Environment.NewLine +
                "         INNER JOIN belterex.COF ON belterex.CMO.NuComFab = belterex.COF.NuComFab)" + Environment.NewLine +
                "  WHERE ((belterex.COF.CodeIEFabricant Like 'A') AND (belterex.SKB.TypeBou=4));" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.SKB" + Environment.NewLine +
                "  SET belterex.SKB.Fabriquant = 'R'" + Environment.NewLine +
                "  FROM ((belterex.CMO INNER JOIN belterex.SKB ON ((belterex.CMO.NuCom = belterex.SKB.NuCom) AND (belterex.CMO.Departement = belterex.SKB.Departement)))" + Environment.NewLine +
                "         INNER JOIN belterex.COF ON belterex.CMO.NuComFab = belterex.COF.NuComFab)" + Environment.NewLine +
                "  WHERE ((belterex.COF.CodeIEFabricant Like 'D') AND (belterex.SKB.TypeBou=4));" + Environment.NewLine +
                Environment.NewLine +
                "  /* Ancien Système 67 - Mise à jour du fabriquant sur chaque ligne SKB de N98 commandé */" + Environment.NewLine +
                "  UPDATE belterex.SKB" + Environment.NewLine +
                "  SET belterex.SKB.Fabriquant = 'A'" + Environment.NewLine +
                "  WHERE ((belterex.SKB.Bovin BETWEEN '6770500001' And '6770549999') AND (belterex.SKB.TypeBou=4));" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.SKB" + Environment.NewLine +
                "  SET belterex.SKB.Fabriquant = 'R'" + Environment.NewLine +
                "  WHERE ((belterex.SKB.Bovin BETWEEN '6770085501' And '6770272500') AND (belterex.SKB.TypeBou=4));" + Environment.NewLine +
                Environment.NewLine +
                "  UPDATE belterex.SKB" + Environment.NewLine +
                "  SET belterex.SKB.Fabriquant = 'R'" + Environment.NewLine +
                "  WHERE ((belterex.SKB.Bovin BETWEEN '6770300001' And '6770309999') AND (belterex.SKB.TypeBou=4));" + Environment.NewLine +
                Environment.NewLine +
                "  /* Codage fabriquant des R2 comme la N98 de départ */" + Environment.NewLine +
                "  UPDATE REBOUC" + Environment.NewLine +
                "  SET REBOUC.Fabriquant = belterex.SKB.Fabriquant" + Environment.NewLine +
                "  FROM belterex.SKB INNER JOIN belterex.SKB AS REBOUC ON belterex.SKB.Bovin = REBOUC.Bovin" + Environment.NewLine +
                "  WHERE ((REBOUC.TypeBou=8) AND (belterex.SKB.TypeBou=4)) OR ((REBOUC.TypeBou=7) AND (belterex.SKB.TypeBou=4));" + Environment.NewLine +
                Environment.NewLine +
                "  /* Mise à jour de la date d'attribution par rapport à stats.BDN_ATTRIBUTION_N98 */" + Environment.NewLine +
                "  EXEC belterex.MajDtAttributionSKB;" + Environment.NewLine +
                Environment.NewLine +
                "END"
            )

            '
            ' Vue V_REBOUCLAGES
            '
            EnqueueWithInfo(
                "ALTER VIEW belterex.V_REBOUCLAGES" + Environment.NewLine +
                "WITH SCHEMABINDING" + Environment.NewLine +
                "AS" + Environment.NewLine +
                "  SELECT CodUtil," + Environment.NewLine +
                "         TDaUtil," + Environment.NewLine +
                "         NuCom," + Environment.NewLine +
                "         NuCompRendu," + Environment.NewLine +
                "         NuEnt," + Environment.NewLine +
                "         TypeBou," + Environment.NewLine +
                "         Cheptel," + Environment.NewLine +
                "         CpBovin," + Environment.NewLine +
                "         Bovin," + Environment.NewLine +
                "         NuSerie," + Environment.NewLine +
                "         NuTrav," + Environment.NewLine +
                "         CodReb," + Environment.NewLine +
                "         TDComm," + Environment.NewLine +
                "         TDLivr," + Environment.NewLine +
                "         TDRetour," + Environment.NewLine +
                "         CodRetour," + Environment.NewLine +
                "         NuComFab," + Environment.NewLine +
                "         TDAttribution," + Environment.NewLine +
                "         Fabriquant," + Environment.NewLine +
                "         (CASE WHEN [TypeBou]='7' THEN 'R1' ELSE 'R2' END) AS CodeTypeBoucle," + Environment.NewLine +
                "         Electro," + Environment.NewLine +
                "         Departement" + Environment.NewLine +
                "  FROM belterex.SKB" + Environment.NewLine +
                "  WHERE ((TypeBou='7') OR (TypeBou='8'))" + Environment.NewLine +
                "        AND" + Environment.NewLine +
                "        (CodUtil='1');"
            )
            ' V_STOCK_N98_DISPO selects from V_BOUCLES_N98_LIVREES WITH SCHEMABINDING. SQL Server
            ' refuses to drop a view that a schema-bound view depends on, so the dependent view is
            ' dropped first. V_REBOUCLAGES above does not depend on either view and is altered in
            ' place instead. In that view, CodeTypeBoucle is 'R1' for TypeBou '7' and 'R2'
            ' otherwise, which given its WHERE clause means TypeBou '8'.
            EnqueueDropView("belterex.V_STOCK_N98_DISPO", False)
            ' The base view is then created before the view that reads from it, the reverse of the
            ' drop order. Both now expose CodRetour and Electro. V_BOUCLES_N98_LIVREES keeps
            ' TypeBou 4 rows that have a TDLivr. V_STOCK_N98_DISPO narrows these further to rows
            ' whose CodUtil is NULL or '5'.
            EnqueueDropView("belterex.V_BOUCLES_N98_LIVREES", False)
            '
            ' Vue V_BOUCLES_N98_LIVREES
            '
            EnqueueWithInfo(
                "CREATE VIEW belterex.V_BOUCLES_N98_LIVREES" + Environment.NewLine +
                "WITH SCHEMABINDING" + Environment.NewLine +
                "AS" + Environment.NewLine +
                "SELECT CodUtil," + Environment.NewLine +
                "       TDaUtil," + Environment.NewLine +
                "       NuCom," + Environment.NewLine +
                "       NuCompRendu," + Environment.NewLine +
                "       NuEnt," + Environment.NewLine +
                "       TypeBou," + Environment.NewLine +
                "       Cheptel," + Environment.NewLine +
                "       CpBovin," + Environment.NewLine +
                "       Bovin," + Environment.NewLine +
                "       NuSerie," + Environment.NewLine +
                "       NuTrav," + Environment.NewLine +
                "       CodReb," + Environment.NewLine +
                "       TDComm," + Environment.NewLine +
                "       TDLivr," + Environment.NewLine +
                "       TDRetour," + Environment.NewLine +
                "       NuComFab," + Environment.NewLine +
                "       TDAttribution," + Environment.NewLine +
                "       Fabriquant," + Environment.NewLine +
                "       CodRetour," + Environment.NewLine +
                "       Electro," + Environment.NewLine +
                "       Departement" + Environment.NewLine +
                "FROM   belterex.SKB" + Environment.NewLine +
                "WHERE  ((TypeBou = '4') AND (TDLivr IS NOT NULL));"
            )
            '
            ' Vue V_STOCK_N98_DISPO
            ' 
            EnqueueWithInfo(
                "CREATE VIEW belterex.V_STOCK_N98_DISPO" + Environment.NewLine +
                "WITH SCHEMABINDING" + Environment.NewLine +
                "AS" + Environment.NewLine +
                "SELECT CodUtil," + Environment.NewLine +
                "       TDaUtil," + Environment.NewLine +
                "       NuCom," + Environment.NewLine +
                "       NuCompRendu," + Environment.NewLine +
                "       NuEnt," + Environment.NewLine +
                "       TypeBou," + Environment.NewLine +
                "       Cheptel," + Environment.NewLine +
                "       CpBovin," + Environment.NewLine +
                "       Bovin," + Environment.NewLine +
                "       NuSerie," + Environment.NewLine +
                "       NuTrav," + Environment.NewLine +
                "       CodReb," + Environment.NewLine +
                "       TDComm," + Environment.NewLine +
                "       TDLivr," + Environment.NewLine +
                "       TDRetour," + Environment.NewLine +
                "       NuComFab," + Environment.NewLine +
                "       TDAttribution," + Environment.NewLine +
                "       Fabriquant," + Environment.NewLine +
                "       CodRetour," + Environment.NewLine +
                "       Electro," + Environment.NewLine +
                "       Departement" + Environment.NewLine +
                "FROM   belterex.V_BOUCLES_N98_LIVREES" + Environment.NewLine +
                "WHERE  ((CodUtil IS NULL) OR (CodUtil = '5'));"
            )

            '
            ' Procédure sp_get_SKB_Naiss
            ' 
            EnqueueDropProcedure("ede.sp_get_SKB_Naiss", False)
            ' Returns every SKB row with TypeBou 4 for the given CpBovin and Bovin. It returns
            ' several rows if several exist, and an empty result set if none match. SELECT * makes
            ' the result follow the SKB column list, so columns added to SKB, such as CodRetour
            ' and Electro here, also appear in this result.
            EnqueueWithInfo(
                "CREATE PROCEDURE belterex.sp_get_SKB_Naiss" + Environment.NewLine +
                "       @CpBovin char(2)," + Environment.NewLine +
                "       @Bovin varchar(12)" + Environment.NewLine +
                "AS" + Environment.NewLine +
                "BEGIN" + Environment.NewLine +
                "  SELECT *" + Environment.NewLine +
                "  FROM belterex.SKB" + Environment.NewLine +
                "  WHERE ((TypeBou=4) AND (CpBovin=@CpBovin) AND (Bovin=@Bovin))" + Environment.NewLine +
                "END"
            )

            '
            ' Table BOV
            '
            EnqueueDropIndex("belterex.BOV", "ABO_idx3", True)
            ' The ABO_ indexes on BOV are dropped and rebuilt under BOV_ names. The new names are
            ' queued only after all three drops.
            EnqueueDropIndex("belterex.BOV", "ABO_idx5", True)
            ' This is the last of the three ABO_ drops. Each one passes True as its third
            ' argument, the same as the SKB_idx9 drop above, while the view and procedure drops in
            ' this method pass False. The numeric suffix carries over to the new names: ABO_idx3
            ' becomes BOV_idx3 on DatePremVelage, ABO_idx5 becomes BOV_idx5 on Sexe, and ABO_idx7
            ' becomes BOV_idx7 on DernRefGen and DernDateRefGen. Because the new names differ from
            ' the old ones, only these drop entries remove the ABO_ indexes. Creating the BOV_
            ' indexes alone would leave both sets on the table.
            EnqueueDropIndex("belterex.BOV", "ABO_idx7", True)
            ' Index on DatePremVelage.
            EnqueueCreateIndex("belterex.BOV", "BOV_idx3", "DatePremVelage", "INDEX")
            ' Index on Sexe. The search procedure below filters on Sexe when @TestSexe is 1,
            ' comparing against a one-character M/F value.
            EnqueueCreateIndex("belterex.BOV", "BOV_idx5", "Sexe", "INDEX")
            ' Index on DernRefGen with DernDateRefGen. The search procedure below tests DernRefGen
            ' for NULL or NOT NULL when @TestHasRefGen is 1. In that procedure, each filter
            ' applies only when its Test flag is 1; with the flag at 0 the step passes every row
            ' through. A NULL @AgeMinMois becomes 0, which makes the age limit the current time.
            ' With @AgeMinMois 6, only animals born on or before six months ago are kept. An
            ' animal counts as present on @DtRecherche when it entered on or before that date and
            ' either left after it or has not left. The SELECT that sets @DtLimiteAgeMin ends with
            ' a semicolon because a WITH clause must follow a terminated statement.
            EnqueueCreateIndex("belterex.BOV", "BOV_idx7", "[DernRefGen], [DernDateRefGen]", "INDEX")

            '
            ' Procedure sp_getcol_BOV_MulticritereEcb
            ' 
            EnqueueWithInfo(
                "CREATE PROCEDURE belterex.sp_getcol_BOV_MulticritereEcb" + Environment.NewLine +
                "       @TestCheptel bit," + Environment.NewLine +
                "       @Cheptel char(8)," + Environment.NewLine +
                "       @TestDtRecherche bit," + Environment.NewLine +
                "       @DtRecherche datetime," + Environment.NewLine +
                "       @TestAgeMinMois bit," + Environment.NewLine +
                "       @AgeMinMois int," + Environment.NewLine +
                "       @TestSexe bit," + Environment.NewLine +
                "       @Sexe char(1), /* Format M/F */" + Environment.NewLine +
                "       @TestHasRefGen bit," + Environment.NewLine +
                "       @HasRefGen bit" + Environment.NewLine +
                "AS" + Environment.NewLine +
                "BEGIN" + Environment.NewLine +
                Environment.NewLine +
                "  -- Initialisation de la date limite age (J - param)" + Environment.NewLine +
                "  IF (@AgeMinMois IS NULL) SELECT @AgeMinMois=0;" + Environment.NewLine +
                "  DECLARE @DtLimiteAgeMin datetime;" + Environment.NewLine +
                "  SELECT @DtLimiteAgeMin = DATEADD(month,@AgeMinMois*-1,GETDATE());" + Environment.NewLine +
                Environment.NewLine +
                "  WITH" + Environment.NewLine +
                "  tmpMouvementCheptel /* Filtre Cheptel */" + Environment.NewLine +
                "  AS (SELECT CpBovin," + Environment.NewLine +
                "             Bovin," + Environment.NewLine +
                "             Cheptel," + Environment.NewLine +
                "             TDentree," + Environment.NewLine +
                "             TDsortie" + Environment.NewLine +
                "      FROM belterex.MVT mv" + Environment.NewLine +
                "      WHERE (((@TestCheptel=1) AND (mv.Cheptel=@Cheptel))" + Environment.NewLine +
                "             OR" + Environment.NewLine +
                "             (@TestCheptel=0))" + Environment.NewLine +
                "      )," + Environment.NewLine +
                "  tmpMouvementDate /* Filtre Date de presence */" + Environment.NewLine +
                "  AS (SELECT tmpMouvementCheptel.CpBovin," + Environment.NewLine +
                "             tmpMouvementCheptel.Bovin," + Environment.NewLine +
                "             tmpMouvementCheptel.Cheptel" + Environment.NewLine +
                "      FROM tmpMouvementCheptel" + Environment.NewLine +
                "      WHERE (((@TestDtRecherche=1) AND ((tmpMouvementCheptel.TDentree)<=@DtRecherche) AND ((tmpMouvementCheptel.TDsortie>@DtRecherche) OR (tmpMouvementCheptel.TDsortie IS NULL)))" + Environment.NewLine +
                "             OR" + Environment.NewLine +
                "             (@TestDtRecherche=0))" + Environment.NewLine +
                "     )," + Environment.NewLine +
                "  tmpIdentiteAge /* Filtre Age */" + Environment.NewLine +
                "  AS (SELECT bo.*" + Environment.NewLine +
                "      FROM belterex.BOV bo" + Environment.NewLine +
                "      WHERE EXISTS (SELECT 1 FROM tmpMouvementDate WHERE (bo.NumBovin = tmpMouvementDate.Bovin) AND (bo.CpBovin = tmpMouvementDate.CpBovin))" + Environment.NewLine +
                "        AND (((@TestAgeMinMois=1) AND (bo.DtNaissance<=@DtLimiteAgeMin))" + Environment.NewLine +
                "             OR" + Environment.NewLine +
                "             (@TestAgeMinMois=0))" + Environment.NewLine +
                "     )," + Environment.NewLine +
                "  tmpIdentiteSexe /* Filtre Sexe */" + Environment.NewLine +
                "  AS (SELECT tmpIdentiteAge.*" + Environment.NewLine +
                "      FROM tmpIdentiteAge" + Environment.NewLine +
                "      WHERE (((@TestSexe=1) AND (tmpIdentiteAge.Sexe=@Sexe))" + Environment.NewLine +
                "             OR" + Environment.NewLine +
                "             (@TestSexe=0))" + Environment.NewLine +
                "     )," + Environment.NewLine +
                "  tmpIdentiteRefGen /* Filtre Référence Génétique */" + Environment.NewLine +
                "  AS (SELECT tmpIdentiteSexe.*" + Environment.NewLine +
                "      FROM tmpIdentiteSexe" + Environment.NewLine +
                "      WHERE (((@TestHasRefGen=1) AND (@HasRefGen=1) AND (tmpIdentiteSexe.DernRefGen IS NOT NULL))" + Environment.NewLine +
                "             OR" + Environment.NewLine +
                "             ((@TestHasRefGen=1) AND (@HasRefGen=0) AND (tmpIdentiteSexe.DernRefGen IS NULL))" + Environment.NewLine +
                "             OR" + Environment.NewLine +
                "             (@TestHasRefGen=0))" + Environment.NewLine +
                "     )" + Environment.NewLine +
                Environment.NewLine +
                "  -- Renvoi du résultat en enregistrements belterex.BOVIDE" + Environment.NewLine +
                "  SELECT * FROM tmpIdentiteRefGen;" + Environment.NewLine +
                Environment.NewLine +
                "END"
            )

            '
            ' Vue V_VELAGES
            ' 
            EnqueueDropView("belterex.V_VELAGES", False)
            ' V_VELAGES is dropped and created rather than altered. It counts each mother's calves
            ' per birth date and birth holding, so twins born the same day at the same holding
            ' give NbVeaux 2. Only births strictly after the cutoff literal are counted. Because
            ' its day and month are both 01, that literal reads the same under day-first and
            ' month-first date settings.
            EnqueueWithInfo(
            "CREATE VIEW belterex.V_VELAGES" + Environment.NewLine +
                    "WITH SCHEMABINDING" + Environment.NewLine +
                    "AS" + Environment.NewLine +
                    "SELECT vx.CpNaisseur AS CpCheptelNais," + Environment.NewLine +
                    "       vx.NumNaisseur AS NumCheptelNais," + Environment.NewLine +
                    "       vx.DtNaissance AS DtVelage," + Environment.NewLine +
                    "       bo.CpBovin AS CpMereIPG," + Environment.NewLine +
                    "       bo.NumBovin AS NumMereIPG," + Environment.NewLine +
                    "       Count(vx.NumBovin) AS NbVeaux" + Environment.NewLine +
                    "FROM belterex.BOV bo" + Environment.NewLine +
                    "INNER JOIN BELTEREX.BOV vx" + Environment.NewLine +
                    "ON ((bo.CpBovin = vx.CpMere) AND (bo.NumBovin = vx.NumMere))" + Environment.NewLine +
                    "WHERE (vx.DtNaissance>'01/01/1998')" + Environment.NewLine +
                    "GROUP BY vx.DtNaissance," + Environment.NewLine +
                    "         bo.CpBovin," + Environment.NewLine +
                    "         bo.NumBovin," + Environment.NewLine +
                    "         vx.CpNaisseur," + Environment.NewLine +
                    "         vx.NumNaisseur;"
                )

        End Sub


#End Region


    End Class
End Namespace
