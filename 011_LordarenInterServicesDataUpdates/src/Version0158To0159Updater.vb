Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Moves the schema from version 158 to 159. It adds the octave order and billing-slip tables with
''' their lookup procedures, and links them to muse.MS_PVE.
''' </summary>
Friend NotInheritable Class Version0158To0159Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Needs no arguments, because the base class receives everything it needs from here. Each
    ''' construction calls InterServicesDataWorker.NewInstance and builds a new
    ''' InterServicesDataChecker, so two updater instances get separate worker and checker objects
    ''' from this constructor. No statement is queued here. All SQL is added later, when the base
    ''' class calls FillSqlCommands, so building the object alone touches no database.
    ''' </summary>
    Public Sub New()
        ' The last two arguments are the from and to versions named in the class summary, 158 then
        ' 159, in that order. The worker and checker go to the base class ahead of them. None of
        ' the statements queued below checks whether its object exists. They therefore expect a
        ' database where OPPORTUNITY, BAF, their indexes and the four procedures are absent, and
        ' where muse.MS_PVE is present. If the version numbers here are changed, that expectation
        ' has to move with them.
        MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 158, 159)
    End Sub

    ''' <summary>
    ''' Only fills the queue; nothing in this method reaches the database. The three helpers append
    ''' to the same queue, so the order of these calls is the order of the statements.
    ''' Create_OPPORTUNITY and Create_BAF are independent of each other, because neither table
    ''' declares a foreign key to the other; swapping them queues the same objects. Each helper
    ''' queues its table first, then the indexes and procedures that name that table. Adding a new
    ''' helper means deciding where it belongs relative to the objects it refers to.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        ' Maj_MS_PVE runs last because its cross-reference procedure joins the two tables created
        ' here first.
        Create_OPPORTUNITY()
        ' A slip points to its order through BfNumCde = OppId. Both columns are char(16) with the
        ' same collation, but no constraint enforces the link. A slip may therefore carry an order
        ' number that has no OPPORTUNITY row, and the insert of that slip still succeeds. Such a
        ' slip then simply drops out of the inner join in sp_get_MS_PVE_Bellemex_OppCleRdo.
        ' Deleting an order likewise leaves its slips in place, pointing at nothing.
        Create_BAF()

        ' muse.MS_PVE is never created by this updater. The index and both procedures queued by
        ' Maj_MS_PVE depend on that table and its NUMBAF and COJOUR columns being present already.
        ' Only NUMBAF is indexed, so sp_get_MS_PVE_NumBaf can seek on NUMBAF and then test COJOUR
        ' among the rows found. A search by COJOUR alone gets no help from this index.
        Maj_MS_PVE()
    End Sub

    ''' <summary>
    ''' Queues four statements for the order table in this order: the table, its OppCleRdo index,
    ''' the sync procedure, then the id lookup, so the index is built on a table that already
    ''' exists. Each CREATE PROCEDURE is queued as its own string, because SQL Server requires it to
    ''' be the only statement in its batch. The text columns use French_CI_AS, which ignores case
    ''' but not accents. After a row with OppId 'ab12' exists, calling sp_Sync_OPPORTUNITY with
    ''' 'AB12' finds that row and updates it instead of inserting a second one, while 'àb12' counts
    ''' as a different key.
    ''' </summary>
    Private Sub Create_OPPORTUNITY()
        ' Amounts are decimal(8, 2), so the largest value is 999999.99. A bigger amount raises an
        ' overflow error rather than being rounded. The CREATE has no existence check, so this
        ' step relies on the updater applying it only once; a second run fails because the table
        ' exists.
        EnqueueWithInfo("CREATE TABLE octave.OPPORTUNITY (" + Environment.NewLine +
                        "  OppId char(16) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                        "  OppTitle varchar(50) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                        "  OppActId varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppDate datetime NULL," + Environment.NewLine +
                        "  OppDateDevis datetime NULL," + Environment.NewLine +
                        "  OppCreId char(16) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                        "  OppModId char(16) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                        "  OppCrDt datetime NOT NULL," + Environment.NewLine +
                        "  OppUpd datetime NOT NULL," + Environment.NewLine +
                        "  OppNumRefCmd varchar(20) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppTechAdrFactTiersId varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppEntPay varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppPerPay varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppPerPayeurId varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppTiersPay varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppEtabPay varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppEntId varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppEntFact varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppPerId varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppEtabBeneficiaireId varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppLieuGeoBeneficiaireId varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppEde varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppLgNumEde varchar(50) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppStatut char(16) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                        "  StatutLibelle varchar(250) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                        "  OppPrelevement bit NOT NULL," + Environment.NewLine +
                        "  OppEnCours decimal(8, 2) NULL," + Environment.NewLine +
                        "  OppValideurId varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppCleRdo varchar(50) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  OppMontantHT decimal(8, 2) NOT NULL," + Environment.NewLine +
                        "  OppMontantTVA decimal(8, 2) NOT NULL," + Environment.NewLine +
                        "  OppMontantTTC decimal(8, 2) NOT NULL," + Environment.NewLine +
                        "  OppAvoirCommande char(16) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                        "  AvoirCommandeLibelle varchar(250) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                        "  CONSTRAINT OPPORTUNITY_pk PRIMARY KEY CLUSTERED (OppId)" + Environment.NewLine +
                        "    WITH (" + Environment.NewLine +
                        "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," + Environment.NewLine +
                        "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" + Environment.NewLine +
                        ")" + Environment.NewLine +
                        "ON [PRIMARY]")

        ' Supports the OppCleRdo filter in muse.sp_get_MS_PVE_Bellemex_OppCleRdo.
        EnqueueCreateIndex("octave.OPPORTUNITY", "OPPORTUNITY_idx", "OppCleRdo", "PRIMARY")

        ' This is an upsert keyed on OppId. It inserts when no row has that id; otherwise it
        ' overwrites every column, including those passed as NULL. Dates arrive as text in style
        ' 103, which is day first, so '01/02/yyyy' means the first of February. Text that does not
        ' parse raises a conversion error. A NULL creation date, update date, status, label or
        ' @oppprelevement_ fails the NOT NULL columns. A status shorter than 16 characters is
        ' stored padded with spaces in the char column.
        EnqueueWithInfo("CREATE PROCEDURE octave.sp_Sync_OPPORTUNITY" + Environment.NewLine +
                        "    @oppid char(16)," + Environment.NewLine +
                        "    @opptitle varchar(50)," + Environment.NewLine +
                        "    @oppactid varchar(16)," + Environment.NewLine +
                        "    @oppdate varchar(20)," + Environment.NewLine +
                        "    @oppdatedevis_ varchar(20)," + Environment.NewLine +
                        "    @oppcreid char(16)," + Environment.NewLine +
                        "    @oppmodid char(16)," + Environment.NewLine +
                        "    @oppcrdt varchar(20)," + Environment.NewLine +
                        "    @oppupd varchar(20)," + Environment.NewLine +
                        "    @oppnumrefcmd_ varchar(20)," + Environment.NewLine +
                        "    @opptechadrfactiersid_ varchar(16)," + Environment.NewLine +
                        "    @oppentpay_ varchar(16)," + Environment.NewLine +
                        "    @oppperpay_ varchar(16)," + Environment.NewLine +
                        "    @oppperpayeurid_ varchar(16)," + Environment.NewLine +
                        "    @opptierspay_ varchar(16)," + Environment.NewLine +
                        "    @oppetabpay_ varchar(16)," + Environment.NewLine +
                        "    @oppentid varchar(16)," + Environment.NewLine +
                        "    @oppentfact_ varchar(16)," + Environment.NewLine +
                        "    @oppperid varchar(16)," + Environment.NewLine +
                        "    @oppetabbeneficiaireid_ varchar(16)," + Environment.NewLine +
                        "    @opplieugeobeneficiaireid_ varchar(16)," + Environment.NewLine +
                        "    @oppede_ varchar(16)," + Environment.NewLine +
                        "    @opplgnumede_ varchar(50)," + Environment.NewLine +
                        "    @oppstatut_ varchar(16)," + Environment.NewLine +
                        "    @StatutLibelle varchar(250)," + Environment.NewLine +
                        "    @oppprelevement_ bit," + Environment.NewLine +
                        "    @oppencours_ decimal(8, 2)," + Environment.NewLine +
                        "    @oppvalideurid_ varchar(16)," + Environment.NewLine +
                        "    @oppclerdo_ varchar(50)," + Environment.NewLine +
                        "    @oppmontanthorstaxe_ decimal(8, 2)," + Environment.NewLine +
                        "    @oppmontanttva_ decimal(8, 2)," + Environment.NewLine +
                        "    @oppmontantttc_ decimal(8, 2)," + Environment.NewLine +
                        "    @oppavoircommande_ varchar(16)," + Environment.NewLine +
                        "    @AvoirCommandeLibelle varchar(250)" + Environment.NewLine +
                        "AS" + Environment.NewLine +
                        "BEGIN" + Environment.NewLine + Environment.NewLine +
                        vbTab + "IF ((SELECT COUNT(*) FROM octave.OPPORTUNITY WHERE OppId=@oppid) = 0)" + Environment.NewLine +
                        "    " + vbTab + "INSERT INTO octave.OPPORTUNITY" + Environment.NewLine +
                        "    " + vbTab + "(OppId," + Environment.NewLine +
                        "         OppTitle," + Environment.NewLine +
                        "         OppActId," + Environment.NewLine +
                        "         OppDate," + Environment.NewLine +
                        "         OppDateDevis," + Environment.NewLine +
                        "         OppCreId," + Environment.NewLine +
                        "         OppModId," + Environment.NewLine +
                        "         OppCrDt," + Environment.NewLine +
                        "         OppUpd," + Environment.NewLine +
                        "         OppNumRefCmd," + Environment.NewLine +
                        "         OppTechAdrFactTiersId," + Environment.NewLine +
                        "         OppEntPay," + Environment.NewLine +
                        "         OppPerPay," + Environment.NewLine +
                        "         OppPerPayeurId," + Environment.NewLine +
                        "         OppTiersPay," + Environment.NewLine +
                        "         OppEtabPay," + Environment.NewLine +
                        "         OppEntId," + Environment.NewLine +
                        "         OppEntFact," + Environment.NewLine +
                        "         OppPerId," + Environment.NewLine +
                        "         OppEtabBeneficiaireId," + Environment.NewLine +
                        "         OppLieuGeoBeneficiaireId," + Environment.NewLine +
                        "         OppEde," + Environment.NewLine +
                        "         OppLgNumEde," + Environment.NewLine +
                        "         OppStatut," + Environment.NewLine +
                        "         StatutLibelle," + Environment.NewLine +
                        "         OppPrelevement," + Environment.NewLine +
                        "         OppEnCours," + Environment.NewLine +
                        "         OppValideurId," + Environment.NewLine +
                        "         OppCleRdo," + Environment.NewLine +
                        "         OppMontantHT," + Environment.NewLine +
                        "         OppMontantTVA," + Environment.NewLine +
                        "         OppMontantTTC," + Environment.NewLine +
                        "         OppAvoirCommande," + Environment.NewLine +
                        "         AvoirCommandeLibelle)" + Environment.NewLine +
                        "    " + vbTab + "VALUES" + Environment.NewLine +
                        "    " + vbTab + "(@oppid," + Environment.NewLine +
                        "         @opptitle," + Environment.NewLine +
                        "         @oppactid," + Environment.NewLine +
                        "         CONVERT(datetime, @oppdate, 103)," + Environment.NewLine +
                        "         CONVERT(datetime, @oppdatedevis_, 103)," + Environment.NewLine +
                        "         @oppcreid," + Environment.NewLine +
                        "         @oppmodid," + Environment.NewLine +
                        "         CONVERT(datetime, @oppcrdt, 103)," + Environment.NewLine +
                        "         CONVERT(datetime, @oppupd, 103)," + Environment.NewLine +
                        "         @oppnumrefcmd_," + Environment.NewLine +
                        "         @opptechadrfactiersid_," + Environment.NewLine +
                        "         @oppentpay_," + Environment.NewLine +
                        "         @oppperpay_," + Environment.NewLine +
                        "         @oppperpayeurid_," + Environment.NewLine +
                        "         @opptierspay_," + Environment.NewLine +
                        "         @oppetabpay_," + Environment.NewLine +
                        "         @oppentid," + Environment.NewLine +
                        "         @oppentfact_," + Environment.NewLine +
                        "         @oppperid," + Environment.NewLine +
                        "         @oppetabbeneficiaireid_," + Environment.NewLine +
                        "         @opplieugeobeneficiaireid_," + Environment.NewLine +
                        "         @oppede_," + Environment.NewLine +
                        "         @opplgnumede_," + Environment.NewLine +
                        "         @oppstatut_," + Environment.NewLine +
                        "         @StatutLibelle," + Environment.NewLine +
                        "         @oppprelevement_," + Environment.NewLine +
                        "         @oppencours_," + Environment.NewLine +
                        "         @oppvalideurid_," + Environment.NewLine +
                        "         @oppclerdo_," + Environment.NewLine +
                        "         @oppmontanthorstaxe_," + Environment.NewLine +
                        "         @oppmontanttva_," + Environment.NewLine +
                        "         @oppmontantttc_," + Environment.NewLine +
                        "         @oppavoircommande_," + Environment.NewLine +
                        "         @AvoirCommandeLibelle)" + Environment.NewLine +
                        "    ELSE" + Environment.NewLine +
                        "    " + vbTab + "UPDATE octave.OPPORTUNITY" + Environment.NewLine +
                        "    " + vbTab + "SET OppId=@oppid," + Environment.NewLine +
                        "            OppTitle=@opptitle," + Environment.NewLine +
                        "            OppActId=@oppactid," + Environment.NewLine +
                        "            OppDate=CONVERT(datetime, @oppdate, 103)," + Environment.NewLine +
                        "            OppDateDevis=CONVERT(datetime, @oppdatedevis_, 103)," + Environment.NewLine +
                        "            OppCreId=@oppcreid," + Environment.NewLine +
                        "            OppModId=@oppmodid," + Environment.NewLine +
                        "            OppCrDt=CONVERT(datetime, @oppcrdt, 103)," + Environment.NewLine +
                        "            OppUpd=CONVERT(datetime, @oppupd, 103)," + Environment.NewLine +
                        "            OppNumRefCmd=@oppnumrefcmd_," + Environment.NewLine +
                        "            OppTechAdrFactTiersId=@opptechadrfactiersid_," + Environment.NewLine +
                        "            OppEntPay=@oppentpay_," + Environment.NewLine +
                        "            OppPerPay=@oppperpay_," + Environment.NewLine +
                        "            OppPerPayeurId=@oppperpayeurid_," + Environment.NewLine +
                        "            OppTiersPay=@opptierspay_," + Environment.NewLine +
                        "            OppEtabPay=@oppetabpay_," + Environment.NewLine +
                        "            OppEntId=@oppentid," + Environment.NewLine +
                        "            OppEntFact=@oppentfact_," + Environment.NewLine +
                        "            OppPerId=@oppperid," + Environment.NewLine +
                        "            OppEtabBeneficiaireId=@oppetabbeneficiaireid_," + Environment.NewLine +
                        "            OppLieuGeoBeneficiaireId=@opplieugeobeneficiaireid_," + Environment.NewLine +
                        "            OppEde=@oppede_," + Environment.NewLine +
                        "            OppLgNumEde=@opplgnumede_," + Environment.NewLine +
                        "            OppStatut=@oppstatut_," + Environment.NewLine +
                        "            StatutLibelle=@StatutLibelle," + Environment.NewLine +
                        "            OppPrelevement=@oppprelevement_," + Environment.NewLine +
                        "            OppEnCours=@oppencours_," + Environment.NewLine +
                        "            OppValideurId=@oppvalideurid_," + Environment.NewLine +
                        "            OppCleRdo=@oppclerdo_," + Environment.NewLine +
                        "            OppMontantHT=@oppmontanthorstaxe_," + Environment.NewLine +
                        "            OppMontantTVA=@oppmontanttva_," + Environment.NewLine +
                        "            OppMontantTTC=@oppmontantttc_," + Environment.NewLine +
                        "            OppAvoirCommande=@oppavoircommande_," + Environment.NewLine +
                        "            AvoirCommandeLibelle=@AvoirCommandeLibelle" + Environment.NewLine +
                        "        WHERE OppId=@oppid;" + Environment.NewLine + Environment.NewLine +
                        "END")

        ' The varchar parameter still matches the char(16) key, because trailing spaces are
        ' ignored when comparing. The primary key means at most one row comes back.
        EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_OPPORTUNITY_Id" + Environment.NewLine +
                        "       @OppId varchar(16)" + Environment.NewLine +
                        "AS" + Environment.NewLine +
                        "BEGIN" + Environment.NewLine +
                        "     SELECT * FROM octave.OPPORTUNITY" + Environment.NewLine +
                        "     WHERE OppId=@OppId;" + Environment.NewLine +
                        "END")
    End Sub

    ''' <summary>
    ''' Queues the slip table, two secondary indexes and one lookup by id, with the table first.
    ''' BfNumCde has the same char(16) type and French_CI_AS collation as OppId, so the join to
    ''' orders compares the columns directly. BfCodeId has no unique constraint in the table, so one
    ''' MS_PVE NUMBAF value can match several slips. BfNumBaf is the second column of BAF_idx, so a
    ''' search on BfNumBaf alone cannot seek that index; only a search that also fixes BfNumCde can.
    ''' BfEnCours is required here, while the matching OppEnCours column on orders accepts NULL.
    ''' </summary>
    Private Sub Create_BAF()
        ' Every column except the status label, payment mode, entry dates, receipt amounts and the
        ' reference fields is required. BfNumBaf is an int, and amounts follow the same decimal(8,
        ' 2) limit as OPPORTUNITY.
        EnqueueWithInfo("CREATE TABLE octave.BAF (" + Environment.NewLine +
                        "  BfId char(16) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                        "  BfCreId char(16) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                        "  BfModId char(16) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                        "  BfCrDt datetime NOT NULL," + Environment.NewLine +
                        "  BfUpd datetime NOT NULL," + Environment.NewLine +
                        "  BfCodeId varchar(25) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                        "  BfNumCde char(16) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                        "  BfDateCrBl datetime NOT NULL," + Environment.NewLine +
                        "  BfStatutId char(16) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                        "  StatutLibelle varchar(250) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  BfMontantHT decimal(8, 2) NOT NULL," + Environment.NewLine +
                        "  BfMontantTTC decimal(8, 2) NOT NULL," + Environment.NewLine +
                        "  BfDateSaisie datetime NULL," + Environment.NewLine +
                        "  BfDateMaj datetime NULL," + Environment.NewLine +
                        "  BfMontantRecette decimal(8, 2) NULL," + Environment.NewLine +
                        "  BfMontantEncaissement decimal(8, 2) NULL," + Environment.NewLine +
                        "  BfEnCours decimal(8, 2) NOT NULL," + Environment.NewLine +
                        "  BfNumBaf int NOT NULL," + Environment.NewLine +
                        "  BfEdeP varchar(50) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  BfNumRef varchar(50) COLLATE French_CI_AS NOT NULL," + Environment.NewLine +
                        "  BfModePmt char(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  ModePmtLibelle varchar(250) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  BfCodeTpEnt varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  BfCodeTpPer varchar(16) COLLATE French_CI_AS NULL," + Environment.NewLine +
                        "  CONSTRAINT BAF_pk PRIMARY KEY CLUSTERED (BfId)" + Environment.NewLine +
                        "    WITH (" + Environment.NewLine +
                        "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," + Environment.NewLine +
                        "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" + Environment.NewLine +
                        ")" + Environment.NewLine +
                        "ON [PRIMARY]")

        ' BfNumCde comes first because the cross-reference joins it to OppId. BfNumBaf second lets
        ' a lookup by order and slip number use the same index.
        EnqueueCreateIndex("octave.BAF", "BAF_idx", "BfNumCde, BfNumBaf", "PRIMARY")
        ' Supports the join from muse.MS_PVE.NUMBAF to BfCodeId.
        EnqueueCreateIndex("octave.BAF", "BAF_idx2", "BfCodeId", "PRIMARY")

        ' As with the order lookup, a shorter varchar id still matches the padded char key, and at
        ' most one row is returned.
        EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_BAF_Id" + Environment.NewLine +
                        "       @BfId varchar(16)" + Environment.NewLine +
                        "AS" + Environment.NewLine +
                        "BEGIN" + Environment.NewLine +
                        "     SELECT * FROM octave.BAF" + Environment.NewLine +
                        "     WHERE BfId=@BfId;" + Environment.NewLine +
                        "END")
    End Sub

    Private Sub Maj_MS_PVE()

        ' Supports the NUMBAF filter of sp_get_MS_PVE_NumBaf and the join from MS_PVE to
        ' octave.BAF.
        EnqueueCreateIndex("muse.MS_PVE", "MS_PVE_idx", "NUMBAF", "PRIMARY")

        ' Both values must match. A NULL for either argument returns no rows, since a comparison
        ' with NULL is never true.
        EnqueueWithInfo("CREATE PROCEDURE muse.sp_get_MS_PVE_NumBaf" + Environment.NewLine +
                        "       @NUMBAF varchar(30)," + Environment.NewLine +
                        "       @COJOUR varchar(2)" + Environment.NewLine +
                        "AS" + Environment.NewLine +
                        "BEGIN" + Environment.NewLine +
                        "     SELECT * FROM muse.MS_PVE" + Environment.NewLine +
                        "     WHERE ((NUMBAF=@NUMBAF) AND (COJOUR=@COJOUR));" + Environment.NewLine +
                        "END")

        ' This walks from a MS_PVE line to its billing slip through NUMBAF = BfCodeId, then from
        ' the slip to its order through BfNumCde = OppId. Only MS_PVE columns come back. Lines
        ' with no matching slip or order are left out, and a line appears once for each matching
        ' slip and order pair. A NULL key returns nothing.
        EnqueueWithInfo("CREATE PROCEDURE muse.sp_get_MS_PVE_Bellemex_OppCleRdo" + Environment.NewLine +
                        "       @OppCleRdo varchar(50)" + Environment.NewLine +
                        "AS" + Environment.NewLine +
                        "BEGIN" + Environment.NewLine +
                        "     SELECT p.*" + Environment.NewLine +
                        "     FROM muse.MS_PVE p" + Environment.NewLine +
                        "     INNER JOIN octave.BAF b ON (p.NUMBAF = b.BfCodeId)" + Environment.NewLine +
                        "     INNER JOIN octave.OPPORTUNITY o ON (b.BfNumCde = o.OppId)" + Environment.NewLine +
                        "     WHERE o.OppCleRdo=@OppCleRdo;" + Environment.NewLine +
                        "END")
    End Sub

End Class
End Namespace
