Namespace Lordaren.Belterex.Data.Updates

	''' <summary>
	''' Moves the schema from version 85 to 86 by queueing SQL statements. Within each step, objects
	''' that depend on a table are dropped before its columns change and rebuilt afterwards.
	''' </summary>
	Friend NotInheritable Class Version0085To0086Updater
		Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

#Region "Constructors"

		''' <summary>
		''' The constructor takes no arguments, so whatever runs the updaters can create this one
		''' without supplying anything. The data worker and the checker it needs are obtained here
		''' and handed to the base class together with the version pair.
		''' </summary>
		Public Sub New()
			' The 85 and 86 passed here are the source and target schema versions. The base class
			' receives them along with the data worker and checker.
			MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 85, 86)
		End Sub

#End Region   'Constructors

#Region "Methods"

		''' <summary>
		''' Each Maj_ step touches one object group and is self-contained. Within a step, the order
		''' of the queued statements matters: drops come first, then column changes, then
		''' re-creations.
		''' </summary>
		Protected Overrides Sub FillSqlCommands()

			' The five steps are queued in this order. No later step names an object that Maj_CHS
			' drops, alters or recreates, and no two steps share an object. The order between
			' steps therefore only decides where each group of statements falls in the queue.
			Maj_CHS()
			' Maj_IND queues only a drop and an UPDATE on a configuration table. It creates
			' nothing, so no statement queued after it can rely on an object it makes.
			Maj_IND()
			' Maj_CMO is the only step that adds columns. They are queued ahead of the procedure
			' that writes them, so the procedure compiles against the widened table.
			Maj_CMO()
			' Maj_RVG_IPGMOU follows the same drop, alter and recreate pattern as Maj_CHS, but for
			' one column and one index.
			Maj_RVG_IPGMOU()
			' Maj_RACE changes a view in place. The two views in Maj_CHS are instead dropped,
			' because their base columns change type.
			Maj_RACE()

		End Sub

		''' <summary>
		''' Both views are created WITH SCHEMABINDING over belterex.CHS, and four indexes sit on its
		''' columns. SQL Server refuses ALTER COLUMN on a column that a schema-bound view or an
		''' index depends on. That is why they are all dropped here and rebuilt after the column
		''' changes.
		''' </summary>
		Private Sub Maj_CHS()
			' This view reads Banque, Guichet, NoCompte and Clerib. Those columns are retyped
			' below, so the view must be gone first.
			EnqueueDropView("gds.V_INFO_BANCAIRE", True)
			' This view also depends on belterex.CHS, through the join ch.CodeINSEE =
			' co.CodeInsee. CodeINSEE is retyped below, so this drop must also come before the
			' ALTER statements. Once rebuilt, a CL_UL row appears only when matching ADR, DET, CHS
			' and INSEE_COMMUNE rows exist, since those are inner joins. CL_AGTS and
			' V_CL_DERNIER_REFLET are left joins, so their columns come back NULL when no match
			' exists.
			EnqueueDropView("belterex.V_ELEVEURS_CL_ACTIFS", True)
			' These four indexes are on CodeINSEE, AdhCCBV, AdhHCP and AdhCL, all of which are
			' altered below. They are recreated under the same names once the columns are final.
			EnqueueDropIndex("belterex.CHS", "CHS_idx", True)
			' CHS_idx2 covers AdhCCBV, the first bit column changed below. Without this drop, the
			' ALTER on that column would fail.
			EnqueueDropIndex("belterex.CHS", "CHS_idx2", True)
			' CHS_idx3 covers AdhHCP. The procedure computes that value rather than receiving it,
			' but the index must still be released before its ALTER.
			EnqueueDropIndex("belterex.CHS", "CHS_idx3", True)
			' CHS_idx4 covers AdhCL. All four index drops come before the first ALTER, so the
			' retype statements can be reordered among themselves without running into an index.
			EnqueueDropIndex("belterex.CHS", "CHS_idx4", True)
			' Each NOT NULL change fails if any existing row still holds NULL in that column. It
			' also fails if a stored value does not fit the new type; for example, CpCheptel must
			' fit in char(2).
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN CpCheptel char(2) NOT NULL;")
			' Every bit column made NOT NULL here gets a value from sp_SPTBCH_V_CHS on every call.
			' Either its parameter is replaced by 0 when NULL, or, for GrBovins to GrEquins and
			' AdhHCP, the procedure computes it as 0 or 1. A new bit NOT NULL column needs the
			' same handling in the procedure, or inserts through it will fail. AdhCCBV is one of
			' the three inputs to AdhHCP, with AdhCL and GrBovins.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN AdhCCBV bit NOT NULL;")
			' AdhFil, AdhCIA and AdhGDS are stored as passed once NULL is replaced by 0. None of
			' the procedure's computed values reads them.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN AdhFil bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN AdhCIA bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN AdhGDS bit NOT NULL;")
			' AtelEngr is the first of the thirteen bovine flags that the procedure ORs into
			' GrBovins: AtelEngr, ProdComm, ProdEmb, GenVia, GenLai, ProdRepro, NaisEngr, VacLai,
			' NaisBrout, VeauBouc, VeauSev, VeauSSMer and BovPens. Any one of them at 1 sets
			' GrBovins to 1.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN AtelEngr bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN ProdComm bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN ProdEmb bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN GenVia bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN GenLai bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN ProdRepro bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN NaisEngr bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN VacLai bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN VeauSSMer bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN VeauSev bit NOT NULL;")
			' RespIden belongs to no group. The procedure only replaces NULL with 0 before storing
			' it.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN RespIden bit NOT NULL;")
			' CaprinLai and CaprinVia feed GrCaprins, which is 1 when either is 1. A herd with
			' only CaprinVia=1 still counts in that group.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN CaprinLai bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN CaprinVia bit NOT NULL;")
			' Chevaux alone decides GrEquins. For rows the procedure inserts, the two always hold
			' the same value, because a NULL Chevaux has already become 0.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN Chevaux bit NOT NULL;")
			' AviCuni, Apicult and Piscicult are each copied one to one into GrVolailleLapin,
			' GrApiculture and GrPisciculture by the procedure.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN AviCuni bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN Apicult bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN Piscicult bit NOT NULL;")
			' TDCrea is the only date column made NOT NULL. The procedure fills it with
			' CONVERT(datetime, @TDCrea, 102), where style 102 reads the yyyy.mm.dd form. It has
			' no NULL replacement for this parameter, so a call with a NULL @TDCrea fails on
			' insert instead of storing a default. TDFin and the other converted dates keep their
			' current definition.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN TDCrea datetime NOT NULL;")
			' FlagDAB and Habilit are plain flags with no derived value. Both get the NULL-to-0
			' replacement before insert.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN FlagDAB bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN Habilit bit NOT NULL;")
			' AdhCL is indexed by CHS_idx4 and is also an input to both AdhHCP and Categorie. A
			' change to its type affects both the index and the procedure logic.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN AdhCL bit NOT NULL;")
			' OvinLai and OvinVia feed GrOvins the same way the caprine pair feeds GrCaprins.
			' Either at 1 gives GrOvins=1.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN OvinLai bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN OvinVia bit NOT NULL;")
			' The three porcine flags PorcEngr, PorcNaisEng and PorcNais feed GrPorcins. For
			' example, PorcNais=1 with the other two at 0 still gives GrPorcins=1.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN PorcEngr bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN PorcNaisEng bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN PorcNais bit NOT NULL;")
			' VeauBouc and NaisBrout sit among the porcine columns here but belong to the bovine
			' group in the procedure. Either at 1 sets GrBovins.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN VeauBouc bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN NaisBrout bit NOT NULL;")
			' CodEdiRecap is a bit, while TypeRecap below is char(1). The procedure replaces a
			' NULL in each with zero, written as the number 0 for the bit and as the character '0'
			' for the char column.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN CodEdiRecap bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN TypeRecap char(1) NOT NULL;")
			' BovPens is the last of the thirteen bovine flags tested for GrBovins.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN BovPens bit NOT NULL;")
			' CodeINSEE becomes char(5) NOT NULL. The procedure fills it with LEFT(@Cheptel,5),
			' and V_ELEVEURS_CL_ACTIFS joins on it to ref.INSEE_COMMUNE.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN CodeINSEE char(5) NOT NULL;")
			' GrBovins and the seven other Gr columns never come from a caller. The procedure
			' declares each as 0 and sets it to 1 only when one of its source flags is 1, so they
			' hold 0 or 1 and never NULL. For example, OvinLai=1 with every bovine flag at 0 gives
			' GrOvins=1 and GrBovins=0.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN GrBovins bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN GrOvins bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN GrCaprins bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN GrPorcins bit NOT NULL;")
			' GrVolailleLapin is 1 exactly when AviCuni is 1.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN GrVolailleLapin bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN GrPisciculture bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN GrApiculture bit NOT NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN GrEquins bit NOT NULL;")
			' AdhHCP is computed: it is 1 only when AdhCL=0, AdhCCBV=0 and GrBovins=1. Categorie
			' then follows from the three flags. The case 0,0,1 gives HCP, AdhCL=1 alone gives
			' CPL, AdhCCBV=1 alone gives CPV, and both at 1 give CPLV. With AdhCL=0, AdhCCBV=0 and
			' no bovine flag set, AdhHCP is 0, no IF matches, and Categorie stays NULL. Categorie
			' is not in the NOT NULL list.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN AdhHCP bit NOT NULL;")
			' HabilR2 gets the NULL-to-0 replacement like Habilit and is the last bit column made
			' NOT NULL.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN HabilR2 bit NOT NULL;")
			' These text columns stay nullable, and their lengths match the nvarchar parameters of
			' sp_SPTBCH_V_CHS. A parameter value longer than its column is rejected on insert
			' rather than stored.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN NumVeto varchar(6) NULL;")
			' NumVeto is varchar(6) while @NumVeto is nvarchar(6). On insert the Unicode value is
			' converted to the column's varchar type, so the length limit matches but the stored
			' character set is the column's.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN Agenthabit varchar(8) NULL;")
			' Agenthabit and AgentVisite both hold up to 8 characters, matching their nvarchar(8)
			' parameters.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN AgentVisite varchar(8) NULL;")
			' Clerib holds two characters and is exposed by V_INFO_BANCAIRE under the name Cle.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN Clerib varchar(2) NULL;")
			' Banque, Guichet and NoCompte are three of the four columns V_INFO_BANCAIRE reads.
			' Banque is also its filter, so a row with Guichet and NoCompte set but Banque NULL is
			' left out of the view.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN Banque varchar(5) NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN Guichet varchar(5) NULL;")
			' NoCompte is the widest bank field at 11 characters, matching @NoCompte nvarchar(11).
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN NoCompte varchar(11) NULL;")
			' IndMarq allows 7 characters. The procedure passes it through with no replacement, so
			' NULL stays NULL.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN IndMarq varchar(7) NULL;")
			' LambX, LambY and LambRef stay text of up to 10 characters. Nothing in the procedure
			' converts them to numbers.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN LambX varchar(10) NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN LambY varchar(10) NULL;")
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN LambRef varchar(10) NULL;")
			' GrpV keeps two characters. The procedure turns the inputs '-0' and '00' into NULL
			' before insert, so '00' is stored as NULL while '01' is stored unchanged.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN GrpV varchar(2) NULL;")
			' MdpNet is the widest column retyped here at 15 characters, equal to the @MdpNet
			' parameter length.
			Enqueue("ALTER TABLE belterex.CHS ALTER COLUMN MdpNet varchar(15) NULL;")
			' The indexes are rebuilt only after every ALTER COLUMN, because each ALTER on an
			' indexed column would fail. Keeping the old names lets later updaters drop them by
			' name.
			EnqueueCreateIndex("belterex.CHS", "CHS_idx", "CodeINSEE", "INDEX")
			' CHS_idx is rebuilt on CodeINSEE, which the procedure fills with LEFT(@Cheptel,5).
			' For a @Cheptel of ABCDEFGH it stores ABCDE. CodeINSEE is now NOT NULL, so a call
			' with a NULL @Cheptel yields a NULL CodeINSEE and the insert fails.
			EnqueueCreateIndex("belterex.CHS", "CHS_idx2", "AdhCCBV", "INDEX")
			' CHS_idx3 is rebuilt on AdhHCP, whose value comes only from the procedure's
			' computation and never from a caller.
			EnqueueCreateIndex("belterex.CHS", "CHS_idx3", "AdhHCP", "INDEX")
			' CHS_idx4 is the last index rebuilt. Both views are queued after it and after every
			' ALTER, so when each CREATE VIEW runs, every column it binds to already has its final
			' type.
			EnqueueCreateIndex("belterex.CHS", "CHS_idx4", "AdhCL", "INDEX")
			' The view is recreated after the ALTERs because it is schema-bound to the retyped
			' columns. Any future change to Banque, Guichet, NoCompte or Clerib must drop it again
			' first. Only herds with a non-NULL Banque appear, and Clerib is exposed as Cle.
			EnqueueWithInfo("CREATE VIEW gds.V_INFO_BANCAIRE" + Environment.NewLine +
						"WITH SCHEMABINDING" + Environment.NewLine +
						"AS" + Environment.NewLine +
						"  SELECT Cheptel," + Environment.NewLine +
						"         Banque," + Environment.NewLine +
						"         Guichet," + Environment.NewLine +
						"         NoCompte," + Environment.NewLine +
						"         Clerib AS Cle" + Environment.NewLine +
						"  FROM belterex.CHS" + Environment.NewLine +
						"  WHERE Banque IS NOT NULL;")
			' CodeInseeReel takes the commune's POLE when it is set and otherwise its own
			' CodeInsee. Only units whose TDaCes IS NULL are listed.
			EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_CL_ACTIFS" + Environment.NewLine +
						"WITH SCHEMABINDING" + Environment.NewLine +
						"AS" + Environment.NewLine +
						"  SELECT ad.Departement," + Environment.NewLine +
						"  		 CASE WHEN (co.POLE IS NULL) then" + Environment.NewLine +
						"              co.CodeInsee" + Environment.NewLine +
						"         ELSE" + Environment.NewLine +
						"              co.POLE" + Environment.NewLine +
						"         END  AS CodeInseeReel," + Environment.NewLine +
						"  	     ad.CpCheptel," + Environment.NewLine +
						"         ad.Cheptel," + Environment.NewLine +
						"         ad.Civil," + Environment.NewLine +
						"         ad.Nom," + Environment.NewLine +
						"         ad.Adresse," + Environment.NewLine +
						"         ad.Adresse2," + Environment.NewLine +
						"         ad.CPostal," + Environment.NewLine +
						"         ad.Commune," + Environment.NewLine +
						"         ad.Tel1," + Environment.NewLine +
						"         ad.Tel2," + Environment.NewLine +
						"         d.Courriel," + Environment.NewLine +
						"         u.UL," + Environment.NewLine +
						"         u.TDaCrea," + Environment.NewLine +
						"         u.NatureContrat," + Environment.NewLine +
						"         u.CodRespMesur," + Environment.NewLine +
						"         u.CodNbTraiObSer," + Environment.NewLine +
						"         u.NbPass," + Environment.NewLine +
						"         u.CodPreRobTrai," + Environment.NewLine +
						"         u.TDaValRobot," + Environment.NewLine +
						"         u.CodCLEF," + Environment.NewLine +
						"         u.TDaValCLEF," + Environment.NewLine +
						"         u.CodTypAdh," + Environment.NewLine +
						"         u.LibTypAdh," + Environment.NewLine +
						"         u.BorInf," + Environment.NewLine +
						"         u.BorSup," + Environment.NewLine +
						"         u.TypInstal," + Environment.NewLine +
						"         u.LibTypInstal," + Environment.NewLine +
						"         u.NbPostTrai," + Environment.NewLine +
						"         u.HeuTraiMat," + Environment.NewLine +
						"         u.HeuTraiSoi," + Environment.NewLine +
						"         u.CodLaiterie," + Environment.NewLine +
						"         u.LibLaite," + Environment.NewLine +
						"         u.GrouAli," + Environment.NewLine +
						"         u.LibGrou," + Environment.NewLine +
						"         u.GrouPro," + Environment.NewLine +
						"         u.ZoneCL," + Environment.NewLine +
						"         u.LibZone," + Environment.NewLine +
						"         u.Region," + Environment.NewLine +
						"         u.LibRegion," + Environment.NewLine +
						"         u.LeucoFax1," + Environment.NewLine +
						"         u.LeucoFax2," + Environment.NewLine +
						"         u.LeucoMail1," + Environment.NewLine +
						"         u.LeucoMail2," + Environment.NewLine +
						"         u.LeucoSMS1," + Environment.NewLine +
						"         u.LeucoSMS2," + Environment.NewLine +
						"         u.Balman," + Environment.NewLine +
						"         u.Dagents," + Environment.NewLine +
						"         u.DoubleEch," + Environment.NewLine +
						"         u.EditionFIVL," + Environment.NewLine +
						"         ag.SectCL," + Environment.NewLine +
						"         LTRIM(ag.Civ + ' ' + ag.Nom) AS NomControleur," + Environment.NewLine +
						"         drfl.DaCtle," + Environment.NewLine +
						"         drfl.NbVp" + Environment.NewLine +
						"  FROM belterex.CL_UL u" + Environment.NewLine +
						"  INNER JOIN belterex.ADR ad ON u.Cheptel = ad.Cheptel" + Environment.NewLine +
						"  INNER JOIN belterex.DET d ON u.Cheptel = d.Cheptel" + Environment.NewLine +
						"  INNER JOIN belterex.CHS ch ON u.Cheptel = ch.Cheptel" + Environment.NewLine +
						"  INNER JOIN ref.INSEE_COMMUNE co ON ch.CodeINSEE = co.CodeInsee" + Environment.NewLine +
						"  LEFT JOIN belterex.CL_AGTS ag ON u.SectCL = ag.SectCL" + Environment.NewLine +
						"  LEFT JOIN belterex.V_CL_DERNIER_REFLET drfl ON u.UL = drfl.UL" + Environment.NewLine +
						"  WHERE u.TDaCes IS NULL;")

			' sp_SPTBCH_V_CHS
			EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CHS" + Environment.NewLine +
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
						"     /* Nettoyage des valeurs 'null' dans les champs de type 'bit' */" & Environment.NewLine &
						Environment.NewLine &
						"     IF (@AdhCCBV IS NULL) SET @AdhCCBV=0;" & Environment.NewLine &
						"     IF (@AdhFil IS NULL) SET @AdhFil=0;" & Environment.NewLine &
						"     IF (@AdhCIA IS NULL) SET @AdhCIA=0;" & Environment.NewLine &
						"     IF (@AdhGDS IS NULL) SET @AdhGDS=0;" & Environment.NewLine &
						"     IF (@AtelEngr IS NULL) SET @AtelEngr=0;" & Environment.NewLine &
						"     IF (@ProdComm IS NULL) SET @ProdComm=0;" & Environment.NewLine &
						"     IF (@ProdEmb IS NULL) SET @ProdEmb=0;" & Environment.NewLine &
						"     IF (@GenVia IS NULL) SET @GenVia=0;" & Environment.NewLine &
						"     IF (@GenLai IS NULL) SET @GenLai=0;" & Environment.NewLine &
						"     IF (@ProdRepro IS NULL) SET @ProdRepro=0;" & Environment.NewLine &
						"     IF (@NaisEngr IS NULL) SET @NaisEngr=0;" & Environment.NewLine &
						"     IF (@VacLai IS NULL) SET @VacLai=0;" & Environment.NewLine &
						"     IF (@VeauSSMer IS NULL) SET @VeauSSMer=0;" & Environment.NewLine &
						"     IF (@VeauSev IS NULL) SET @VeauSev=0;" & Environment.NewLine &
						"     IF (@CaprinLai IS NULL) SET @CaprinLai=0;" & Environment.NewLine &
						"     IF (@CaprinVia IS NULL) SET @CaprinVia=0;" & Environment.NewLine &
						"     IF (@Chevaux IS NULL) SET @Chevaux=0;" & Environment.NewLine &
						"     IF (@AviCuni IS NULL) SET @AviCuni=0;" & Environment.NewLine &
						"     IF (@Apicult IS NULL) SET @Apicult=0;" & Environment.NewLine &
						"     IF (@Piscicult IS NULL) SET @Piscicult=0;" & Environment.NewLine &
						"     IF (@FlagDAB IS NULL) SET @FlagDAB=0;" & Environment.NewLine &
						"     IF (@AdhCL IS NULL) SET @AdhCL=0;" & Environment.NewLine &
						"     IF (@OvinLai IS NULL) SET @OvinLai=0;" & Environment.NewLine &
						"     IF (@OvinVia IS NULL) SET @OvinVia=0;" & Environment.NewLine &
						"     IF (@PorcEngr IS NULL) SET @PorcEngr=0;" & Environment.NewLine &
						"     IF (@PorcNaisEng IS NULL) SET @PorcNaisEng=0;" & Environment.NewLine &
						"     IF (@PorcNais IS NULL) SET @PorcNais=0;" & Environment.NewLine &
						"     IF (@VeauBouc IS NULL) SET @VeauBouc=0;" & Environment.NewLine &
						"     IF (@NaisBrout IS NULL) SET @NaisBrout=0;" & Environment.NewLine &
						"     IF (@CodEdiRecap IS NULL) SET @CodEdiRecap=0;" & Environment.NewLine &
						"     IF (@BovPens IS NULL) SET @BovPens=0;" & Environment.NewLine &
						"     IF (@TypeRecap IS NULL) SET @TypeRecap='0';" & Environment.NewLine &
						"     IF (@RespIden IS NULL) SET @RespIden=0;" & Environment.NewLine &
						"     IF (@Habilit IS NULL) SET @Habilit=0;" & Environment.NewLine &
						"     IF (@HabilR2 IS NULL) SET @HabilR2=0;" & Environment.NewLine &
						"     IF ((@GrpV='-0') OR (@GrpV='00')) SET @GrpV=NULL;" & Environment.NewLine &
						Environment.NewLine &
						"     /* Mise à jour des Champs Calculés sur la table */" & Environment.NewLine &
						Environment.NewLine &
						"	 DECLARE @GrBovins bit; SET @GrBovins=0;" & Environment.NewLine &
						"     IF ((@AtelEngr=1) OR (@ProdComm=1) OR (@ProdEmb=1) OR (@GenVia=1) OR (@GenLai=1) OR (@ProdRepro=1) OR (@NaisEngr=1) OR (@VacLai=1) OR (@NaisBrout=1) OR (@VeauBouc=1) OR (@VeauSev=1) OR (@VeauSSMer=1) OR (@BovPens=1)) SET @GrBovins=1;" & Environment.NewLine &
						Environment.NewLine &
						"     DECLARE @GrOvins bit; SET @GrOvins=0;" & Environment.NewLine &
						"     IF ((@OvinLai=1) OR (@OvinVia=1)) SET @GrOvins=1;" & Environment.NewLine &
						Environment.NewLine &
						"     DECLARE @GrCaprins bit; SET @GrCaprins=0;" & Environment.NewLine &
						"     IF ((@CaprinLai=1) OR (@CaprinVia=1)) SET @GrCaprins=1;" & Environment.NewLine &
						Environment.NewLine &
						"     DECLARE @GrPorcins bit; SET @GrPorcins=0;" & Environment.NewLine &
						"     IF ((@PorcEngr=1) OR (@PorcNais=1) OR (@PorcNaisEng=1)) SET @GrPorcins=1;" & Environment.NewLine &
						Environment.NewLine &
						"     DECLARE @GrVolailleLapin bit; SET @GrVolailleLapin=0;" & Environment.NewLine &
						"     IF (@AviCuni=1) SET @GrVolailleLapin=1;" & Environment.NewLine &
						Environment.NewLine &
						"     DECLARE @GrPisciculture bit; SET @GrPisciculture=0;" & Environment.NewLine &
						"     IF (@Piscicult=1) SET @GrPisciculture=1;" & Environment.NewLine &
						Environment.NewLine &
						"     DECLARE @GrApiculture bit; SET @GrApiculture=0;" & Environment.NewLine &
						"     IF (@Apicult=1) SET @GrApiculture=1;" & Environment.NewLine &
						Environment.NewLine &
						"     DECLARE @GrEquins bit; SET @GrEquins=0;" & Environment.NewLine &
						"     IF (@Chevaux=1) SET @GrEquins=1;" & Environment.NewLine &
						Environment.NewLine &
						"     DECLARE @AdhHCP bit; SET @AdhHCP=0;" & Environment.NewLine &
						"     IF ((@AdhCL=0) AND (@AdhCCBV=0) AND (@GrBovins=1)) SET @AdhHCP=1;" & Environment.NewLine &
						Environment.NewLine &
						"     DECLARE @Categorie varchar(4); SET @Categorie=NULL;" & Environment.NewLine &
						"     IF ((@AdhCL=0) AND (@AdhCCBV=0) AND (@AdhHCP=1)) SET @Categorie='HCP';" & Environment.NewLine &
						"     IF ((@AdhCL=1) AND (@AdhCCBV=0) AND (@AdhHCP=0)) SET @Categorie='CPL';" & Environment.NewLine &
						"     IF ((@AdhCL=0) AND (@AdhCCBV=1) AND (@AdhHCP=0)) SET @Categorie='CPV';" & Environment.NewLine &
						"     IF ((@AdhCL=1) AND (@AdhCCBV=1) AND (@AdhHCP=0)) SET @Categorie='CPLV';" & Environment.NewLine &
						Environment.NewLine &
						"     /* Insertion de l'enregistrement dans la table */" & Environment.NewLine &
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
						"          TDElectro," & Environment.NewLine &
						"          GrBovins," & Environment.NewLine &
						"          GrOvins," & Environment.NewLine &
						"          GrCaprins," & Environment.NewLine &
						"          GrPorcins," & Environment.NewLine &
						"          GrVolailleLapin," & Environment.NewLine &
						"          GrPisciculture," & Environment.NewLine &
						"          GrApiculture," & Environment.NewLine &
						"          GrEquins," & Environment.NewLine &
						"          AdhHCP," & Environment.NewLine &
						"          Categorie," & Environment.NewLine &
						"          CodeINSEE)" & Environment.NewLine &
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
						"          CONVERT(datetime, @TDElectro, 102)," & Environment.NewLine &
						"          @GrBovins," & Environment.NewLine &
						"          @GrOvins," & Environment.NewLine &
						"          @GrCaprins," & Environment.NewLine &
						"          @GrPorcins," & Environment.NewLine &
						"          @GrVolailleLapin," & Environment.NewLine &
						"          @GrPisciculture," & Environment.NewLine &
						"          @GrApiculture," & Environment.NewLine &
						"          @GrEquins," & Environment.NewLine &
						"          @AdhHCP," & Environment.NewLine &
						"          @Categorie," & Environment.NewLine &
						"          LEFT(@Cheptel,5));" & Environment.NewLine &
						Environment.NewLine &
						"END")

			' After this change the procedure takes no parameters and only runs
			' belterex.FillTableSigHors67.
			EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_V_CHS" + Environment.NewLine +
						"AS" + Environment.NewLine &
						"BEGIN" + Environment.NewLine &
						Environment.NewLine &
						"  /* Maj Sig Hors 67 */" + Environment.NewLine &
						"  EXEC belterex.FillTableSigHors67;" + Environment.NewLine &
						Environment.NewLine &
						"END")
		End Sub

		''' <summary>
		''' Drops sp_SPTBAF_VS_IND, then blanks every ProcFin in progs.MAJIC_TABLES that named it.
		''' No row is left pointing to a procedure that no longer exists. The rows themselves are
		''' kept, only with ProcFin set to NULL.
		''' </summary>
		Private Sub Maj_IND()
			' The procedure is dropped before the UPDATE, so by the time progs.MAJIC_TABLES is
			' cleared, the name it held no longer resolves to anything.
			EnqueueDropProcedure("belterex.sp_SPTBAF_VS_IND", True)
			' The WHERE clause compares ProcFin with the exact text belterex.sp_SPTBAF_VS_IND, so
			' only rows holding that schema-qualified form are cleared. Running the statement
			' again finds no matching rows and changes nothing.
			Enqueue("UPDATE progs.MAJIC_TABLES SET ProcFin=NULL WHERE ProcFin='belterex.sp_SPTBAF_VS_IND';")
		End Sub

		''' <summary>
		''' NbPoint and NbPinc must exist before sp_SPTBCH_V_CMO is altered. SQL Server checks
		''' column names against an existing table when the procedure is compiled, and the INSERT
		''' below names both columns.
		''' </summary>
		Private Sub Maj_CMO()
			' NbPoint is added to belterex.CMO as int, the same type as the @NbPoint parameter it
			' receives.
			EnqueueCreateColumn("belterex", "CMO", "NbPoint", "int", True)
			' NbPinc follows the same pattern. The procedure's four date parameters are
			' varchar(10), exactly the length of the yyyy.mm.dd form that CONVERT style 102 reads:
			' 4 + 1 + 2 + 1 + 2 = 10.
			EnqueueCreateColumn("belterex", "CMO", "NbPinc", "int", True)

			' A NULL @CodPreta is stored as 0. NbPoint and NbPinc are passed through unchanged, so
			' NULL stays NULL.
			EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CMO" + Environment.NewLine +
						"       @CodPreta bit," + Environment.NewLine &
						"       @TDaEnvBonCom varchar(10)," + Environment.NewLine &
						"       @TDaLiv varchar(10)," + Environment.NewLine &
						"       @TDaSaiBonCom varchar(10)," + Environment.NewLine &
						"       @TDaPreta varchar(10)," + Environment.NewLine &
						"       @NuComFab int," + Environment.NewLine &
						"       @NuEnt varchar(8)," + Environment.NewLine &
						"       @NuMoe varchar(8)," + Environment.NewLine &
						"       @NuCom int," + Environment.NewLine &
						"       @Departement varchar(2)," + Environment.NewLine &
						"       @NbPoint int," + Environment.NewLine &
						"       @NbPinc int" + Environment.NewLine &
						"AS" + Environment.NewLine &
						"BEGIN" + Environment.NewLine &
						Environment.NewLine &
						"     IF (@CodPreta is null) SET @CodPreta=0;" + Environment.NewLine &
						Environment.NewLine &
						"     INSERT INTO belterex.CMO" + Environment.NewLine &
						"         (CodPreta," + Environment.NewLine &
						"          TDaEnvBonCom," + Environment.NewLine &
						"          TDaLiv," + Environment.NewLine &
						"          TDaSaiBonCom," + Environment.NewLine &
						"          TDaPreta," + Environment.NewLine &
						"          NuComFab," + Environment.NewLine &
						"          NuEnt," + Environment.NewLine &
						"          NuMoe," + Environment.NewLine &
						"          NuCom," + Environment.NewLine &
						"          Departement," + Environment.NewLine &
						"          NbPoint," + Environment.NewLine &
						"          NbPinc)" + Environment.NewLine &
						"     VALUES" + Environment.NewLine &
						"         (@CodPreta," + Environment.NewLine &
						"          CONVERT(datetime, @TDaEnvBonCom, 102)," + Environment.NewLine &
						"          CONVERT(datetime, @TDaLiv, 102)," + Environment.NewLine &
						"          CONVERT(datetime, @TDaSaiBonCom, 102)," + Environment.NewLine &
						"          CONVERT(datetime, @TDaPreta, 102)," + Environment.NewLine &
						"          @NuComFab," + Environment.NewLine &
						"          @NuEnt," + Environment.NewLine &
						"          @NuMoe," + Environment.NewLine &
						"          @NuCom," + Environment.NewLine &
						"          @Departement," + Environment.NewLine &
						"          @NbPoint," + Environment.NewLine &
						"          @NbPinc);" + Environment.NewLine &
						Environment.NewLine &
						"END")
		End Sub

		''' <summary>
		''' The index on CAENTR blocks ALTER COLUMN, so it is dropped first and recreated under the
		''' same name afterwards. The change fails if any row has a NULL CAENTR or a value longer
		''' than one character.
		''' </summary>
		Private Sub Maj_RVG_IPGMOU()
			' This is the only index dropped in this step. Any other index on belterex.RVG_IPGMOU
			' that covers CAENTR would also block the ALTER below and would need its own drop
			' here.
			EnqueueDropIndex("belterex.RVG_IPGMOU", "RVG_IPGMOU_idx2", True)
			' As a fixed-length char(1) column, each stored CAENTR value takes exactly one
			' character. The index recreated next is built over this new type.
			Enqueue("ALTER TABLE belterex.RVG_IPGMOU ALTER COLUMN CAENTR char(1) NOT NULL;")
			' The index comes back with the same name and column, so anything that refers to
			' RVG_IPGMOU_idx2 by name finds it again after the update.
			EnqueueCreateIndex("belterex.RVG_IPGMOU", "RVG_IPGMOU_idx2", "CAENTR", "INDEX")
		End Sub

		''' <summary>
		''' ALTER VIEW keeps the view's existing permissions, which dropping and recreating it would
		''' lose. The view gains TypeProduction from ref.RACE_TYPEPROD.
		''' </summary>
		Private Sub Maj_RACE()
			' The view is WITH SCHEMABINDING, so every column it uses from belterex.RFRACE, plus
			' Code and TypeProduction in ref.RACE_TYPEPROD, is locked against ALTER COLUMN until
			' the view is changed or dropped, as in Maj_CHS. The inner join lists a race only when
			' RACE_TYPEPROD has a row whose Code equals its CORABO. A race with no such row drops
			' out of the view, and one with two such rows appears twice.
			EnqueueWithInfo("ALTER VIEW ref.V_RACE" + Environment.NewLine +
						"WITH SCHEMABINDING" + Environment.NewLine +
						"AS" + Environment.NewLine +
						"  SELECT r.CORABO," + Environment.NewLine +
						"         r.CORABR," + Environment.NewLine +
						"         r.LIBELO," + Environment.NewLine +
						"         r.SOREFE," + Environment.NewLine +
						"         r.COVALI," + Environment.NewLine +
						"         r.DCRE," + Environment.NewLine +
						"         r.DMAJ," + Environment.NewLine +
						"         r.COOC," + Environment.NewLine +
						"         r.COSI," + Environment.NewLine +
						"         r.COSU," + Environment.NewLine +
						"         r.TYRACE," + Environment.NewLine +
						"         r.INRAPU," + Environment.NewLine +
						"         r.DUGEST," + Environment.NewLine +
						"         r.DADEVA," + Environment.NewLine +
						"         r.DAFIVA," + Environment.NewLine +
						"         r.COMMEN," + Environment.NewLine +
						"         ty.TypeProduction" + Environment.NewLine +
						"  FROM belterex.RFRACE r" + Environment.NewLine +
						"  INNER JOIN ref.RACE_TYPEPROD ty" + Environment.NewLine +
						"  ON r.CORABO = ty.Code;")
		End Sub

#End Region  'Methods

	End Class

End Namespace
