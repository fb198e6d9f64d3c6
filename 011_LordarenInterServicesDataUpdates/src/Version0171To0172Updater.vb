Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Upgrade step that adds four 'COMODE' reference rows and the cattle ear-tag billing columns
    ''' to FAC_COMPL_COTISATION and FAC_TYPE_COTISATION. It then restates the procedures and the
    ''' view that must name those columns.
    ''' </summary>
    Friend NotInheritable Class Version0171To0172Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Builds the step with its data worker, its checker, and the version range it covers.
        ''' </summary>
        Public Sub New()
            ' 171 and 172 repeat the version pair in the class name. Keep the two in agreement if
            ' the step is ever renumbered.
            MyBase.New(InterServicesDataWorker.NewInstance(), _
                       New InterServicesDataChecker, _
                       171, 172)
        End Sub

        ''' <summary>
        ''' Statements are enqueued in dependency order. Each table gets its new columns before the
        ''' procedure or view that names them, because those ALTER statements fail on unknown
        ''' columns. Moving a helper call or an ALTER ahead of its columns breaks the step.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' These INSERTs carry no existence check. Each run adds the four rows again unless a
            ' key on REF_DIVERS rejects them, so this step must be applied only once per database.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','BNAI','Boucles bovines de naissance (conv. + élec.) (Année N-1)');")
            ' Each label sits inside a single-quoted SQL literal within a VB string, so if a label
            ' is ever edited to contain an apostrophe, that apostrophe must be doubled in the SQL
            ' text. Otherwise the literal ends early and the statement fails to parse. This row's
            ' label covers conventional and electronic R2 tags together, unlike the
            ' conventional-only R2 row two lines below, so the two codes must stay distinct.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','BREB','Boucles R2 bovines (conv. + élec.) (Année N-1)');")
            ' This row's label names N98 tags, the same kind as the AvecFactBouclesN98 flag and
            ' NbBouclesN98 count added below. Those columns are separate from the older N98 refund
            ' columns already in the procedure (AvecRemboursementN98, NbTotalN98,
            ' NbRemboursementN98), and nothing in this step links them. A query filtering on
            ' CodeRef = 'COMODE' returns these four rows alongside any rows already filed under
            ' that code.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','BN98','Boucles N98 bovines (Année N-1)');")
            ' The label limits this row to conventional R2 tags, which matches the
            ' AvecFactBouclesR2Conv flag and the NbBouclesR2Conv count. The BREB row covers
            ' conventional and electronic tags together. The older AvecFactBouclesR2Elec flag,
            ' with its HDX and FDX counts, stays in the procedure unchanged. Any new code added to
            ' this group must not reuse BNAI, BREB, BN98 or BR2C, because the INSERT text does
            ' nothing itself to stop a second row with the same CodeRef and ValRef.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','BR2C','Boucles R2 conv. bovines (Année N-1)');")

            ' The two helpers touch different tables and objects, so they do not depend on each
            ' other. Inside each helper, the columns must stay ahead of the ALTER statements.
            Update_FAC_COMPL_COTISATION()
            ' The independence noted above holds because V_FAC_FACTURE_COTISATION reads only
            ' V_FAC_FACTURE, FAC_COMPL_COTISATION and FAC_COMPL_COTISATION_VOLAILLES, never
            ' FAC_TYPE_COTISATION, so the four flags added there need no view restated. When this
            ' call returns, the queue holds, in order, the four INSERTs, then the
            ' FAC_COMPL_COTISATION columns and their two ALTERs, then the FAC_TYPE_COTISATION
            ' columns and their ALTER.
            Update_FAC_TYPE_COTISATION()
        End Sub

        ''' <summary>
        ''' Adds the four flags and two counts to FAC_COMPL_COTISATION. It then restates
        ''' Action_FAC_COMPL_COTISATION and V_FAC_FACTURE_COTISATION, which both list these columns,
        ''' so the three stay in step.
        ''' </summary>
        Private Sub Update_FAC_COMPL_COTISATION()
            ' The matching parameter @AvecFactBouclesNaisBov has no default, so once the ALTER
            ' below runs, every caller of Action_FAC_COMPL_COTISATION must pass this and the other
            ' five new parameters, or SQL Server rejects the call. The INSERT names this column
            ' explicitly, so a caller passing NULL sends NULL to the column instead of letting any
            ' default apply. Each 'U' call also overwrites it. The schema-bound view below reads
            ' this column, so after this step it cannot be dropped or retyped until that view is
            ' altered or dropped.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecFactBouclesNaisBov", "bit", True, False, "0")
            ' This flag is distinct from AvecFactBouclesR2Elec, which the procedure and view
            ' already carry along with NbBouclesR2HDX and NbBouclesR2FDX. The two names differ
            ' only by a suffix. In the INSERT, columns and VALUES are matched by position, not by
            ' name. @AvecFactBouclesR2 is second among the six new entries in both lists. If two
            ' same-typed entries are swapped in only one list, each flag is stored in the other's
            ' column without any error.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecFactBouclesR2", "bit", True, False, "0")
            ' This N98 tag flag pairs with NbBouclesN98, whose smallint type holds -32768 to
            ' 32767. The older N98 counts in the procedure, @NbTotalN98 and @NbRemboursementN98,
            ' are decimal(3,0) and top out at 999. For example, 1200 fits NbBouclesN98 but
            ' overflows when converted to either older parameter. Any code that copies a count
            ' between these fields must keep to the smaller range.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecFactBouclesN98", "bit", True, False, "0")
            ' smallint matches the @NbBouclesN98 parameter type, so every value the procedure
            ' accepts fits the column unchanged.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "NbBouclesN98", "smallint", True)
            ' The six new columns close the view's select list, just as they close the procedure's
            ' parameter list, INSERT list and SET list. The view keeps its derived columns. With
            ' NbMvtPapier 3 and NbMvtElectronique 1, NbMvtTotal is 4 and TauxNotifElectronique is
            ' 1/4, returned as 0.250000. When both counts are NULL or 0, the CASE returns 0
            ' instead of dividing by zero. A total above 99999 does not fit decimal(5,0) and
            ' raises an overflow error in the query. The INNER JOIN drops invoices with no
            ' FAC_COMPL_COTISATION row. The LEFT JOIN with ISNULL gives NbElementsVolaille 0 when
            ' no poultry rows exist.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecFactBouclesR2Conv", "bit", True, False, "0")
            ' smallint matches @NbBouclesR2Conv for the same reason as NbBouclesN98.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "NbBouclesR2Conv", "smallint", True)

            ' ALTER PROCEDURE replaces the entire definition, so every existing parameter and
            ' column is restated here together with the six new ones. It keeps the permissions
            ' already granted on the procedure, and it fails if dbo.Action_FAC_COMPL_COTISATION
            ' does not exist yet.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & Environment.NewLine & _
                            "       @MODE char(1)," & Environment.NewLine & _
                            "       @IdComplCotisation int OUTPUT," & Environment.NewLine & _
                            "       @TypeTiers int," & Environment.NewLine & _
                            "       @CdAnnee char(2)," & Environment.NewLine & _
                            "       @CdOrganisme char(5)," & Environment.NewLine & _
                            "       @CdTypeCotisation int," & Environment.NewLine & _
                            "       @TypeFacture char(1)," & Environment.NewLine & _
                            "       @Commentaire varchar(255)," & Environment.NewLine & _
                            "       @Categorie varchar(4)," & Environment.NewLine & _
                            "       @AdhNotifElectronique bit," & Environment.NewLine & _
                            "       @SectCL varchar(3)," & Environment.NewLine & _
                            "       @DtEditLivreBovin datetime," & Environment.NewLine & _
                            "       @NbBovins decimal(6,2)," & Environment.NewLine & _
                            "       @NbPagesLivreBovin tinyint," & Environment.NewLine & _
                            "       @NbMvtPapier int," & Environment.NewLine & _
                            "       @NbMvtElectronique int," & Environment.NewLine & _
                            "       @NbMvtIgnore int," & Environment.NewLine & _
                            "       @AvecRemise bit," & Environment.NewLine & _
                            "       @QuantiteRemise decimal(8,2)," & Environment.NewLine & _
                            "       @AvecRemiseNotifElectronique bit," & Environment.NewLine & _
                            "       @AvecPartASDA bit," & Environment.NewLine & _
                            "       @AvecPartGDS bit," & Environment.NewLine & _
                            "       @AvecPartFDSEA bit," & Environment.NewLine & _
                            "       @AvecPartEDE bit," & Environment.NewLine & _
                            "       @AvecPartCaisseSolidarite bit," & Environment.NewLine & _
                            "       @AvecRemboursementN98 bit," & Environment.NewLine & _
                            "       @NbTotalN98 decimal(3,0)," & Environment.NewLine & _
                            "       @NbRemboursementN98 decimal(3,0)," & Environment.NewLine & _
                            "       @AvecCvoBovins bit," & Environment.NewLine & _
                            "       @UbeVache decimal(6,2)," & Environment.NewLine & _
                            "       @UbeAutreBovins decimal(6,2)," & Environment.NewLine & _
                            "       @AvecForfaitBovins bit," & Environment.NewLine & _
                            "       @AvecNbBovins bit," & Environment.NewLine & _
                            "       @AvecForfaitOC bit," & Environment.NewLine & _
                            "       @AvecForfaitCvoOC bit," & Environment.NewLine & _
                            "       @AvecCvoOvins bit," & Environment.NewLine & _
                            "       @AvecCvoCaprins bit," & Environment.NewLine & _
                            "       @AnneeRecensementOC varchar(4)," & Environment.NewLine & _
                            "       @OvinsLaitReproducteurs decimal(5,0)," & Environment.NewLine & _
                            "       @OvinsViandeReproducteurs decimal(5,0)," & Environment.NewLine & _
                            "       @CaprinsLaitReproducteurs decimal(5,0)," & Environment.NewLine & _
                            "       @CaprinsViandeReproducteurs decimal(5,0)," & Environment.NewLine & _
                            "       @OvinsEngraissesAnneePassee decimal(5,0)," & Environment.NewLine & _
                            "       @CaprinsEngraissesAnneePassee decimal(5,0)," & Environment.NewLine & _
                            "       @DtValeur datetime," & Environment.NewLine & _
                            "       @NumDetenteur varchar(12)," & Environment.NewLine & _
                            "       @ModeNbBovins varchar(4)," & Environment.NewLine & _
                            "       @AvecAboNotifElec bit," & Environment.NewLine & _
                            "       @EstAboEstElevageBovin bit," & Environment.NewLine & _
                            "       @EstAboEstElevageOvin bit," & Environment.NewLine & _
                            "       @EstAboSiteNeutreBovin bit," & Environment.NewLine & _
                            "       @EstAboSiteNeutreOvin bit," & Environment.NewLine & _
                            "       @EstAboFTP bit," & Environment.NewLine & _
                            "       @AvecAboCPB bit," & Environment.NewLine & _
                            "       @AvecDocCircOC bit," & Environment.NewLine & _
                            "       @NbDocCircOC int," & Environment.NewLine & _
                            "       @CdTransfertDetteAtm int," & Environment.NewLine & _
                            "       @AvecForfaitElevageBovin bit," & Environment.NewLine & _
                            "       @AvecForfaitElevageBovinGDS bit," & Environment.NewLine & _
                            "       @AvecForfaitElevageVolaille bit," & Environment.NewLine & _
                            "       @AvecCvoVolaille bit," & Environment.NewLine & _
                            "       @AvecPartCaisseSolidarite2 bit," & Environment.NewLine & _
                            "       @AvecFactBouclesN10 bit," & Environment.NewLine & _
                            "       @NbBouclesN10HDX smallint," & Environment.NewLine & _
                            "       @NbBouclesN10FDX smallint," & Environment.NewLine & _
                            "       @AvecFactBouclesR2Elec bit," & Environment.NewLine & _
                            "       @NbBouclesR2HDX smallint," & Environment.NewLine & _
                            "       @NbBouclesR2FDX smallint," & Environment.NewLine & _
                            "       @NumeroTiers varchar(16)," & Environment.NewLine & _
                            "       @CdComplCotisTrfAtm int," & Environment.NewLine & _
                            "       @CdOrganismePrest char(5)," & Environment.NewLine & _
                            "       @AvecForfaitCvoBovins bit," & Environment.NewLine & _
                            "       @AvecPartGdsAsdaRech bit," & Environment.NewLine & _
                            "       @AvecPartFMSE bit," & Environment.NewLine & _
                            "       @AvecPartCaisseCoupDur bit," & Environment.NewLine & _
                            "       @AvecForfaitElevageOcGds bit," & Environment.NewLine & _
                            "       @AvecPartGdsOC bit," & Environment.NewLine & _
                            "       @AvecPartFmseOC bit," & Environment.NewLine & _
                            "       @AvecNewForfaitCvoOC bit," & Environment.NewLine & _
                            "       @OvinsLaitNesAnneePassee decimal(5,0)," & Environment.NewLine & _
                            "       @OvinsViandeNesAnneePassee decimal(5,0)," & Environment.NewLine & _
                            "       @CaprinsLaitNesAnneePassee decimal(5,0)," & Environment.NewLine & _
                            "       @CaprinsViandeNesAnneePassee decimal(5,0)," & Environment.NewLine & _
                            "       @AvecCvoOvinsCaprins bit," & Environment.NewLine & _
                            "       @AvecPartAsdaVerte bit," & Environment.NewLine & _
                            "       @AvecPartAsdaJaune bit," & Environment.NewLine & _
                            "       @AvecPartAsdaVerteJaune bit," & Environment.NewLine & _
                            "       @AvecCaisseCoupDurVolaille bit," & Environment.NewLine & _
                            "       @NbCaisseCoupDurVolaille decimal(9,3)," & Environment.NewLine & _
                            "       @AvecFactMouvements bit," & Environment.NewLine & _
                            "       @DtMinAboNotifBovin datetime," & Environment.NewLine & _
                            "       @AvecFactBouclesNaisBov bit," & Environment.NewLine & _
                            "       @AvecFactBouclesR2 bit," & Environment.NewLine & _
                            "       @AvecFactBouclesN98 bit," & Environment.NewLine & _
                            "       @NbBouclesN98 smallint," & Environment.NewLine & _
                            "       @AvecFactBouclesR2Conv bit," & Environment.NewLine & _
                            "       @NbBouclesR2Conv smallint" & Environment.NewLine & _
                            "AS" & Environment.NewLine & _
                            "BEGIN" & Environment.NewLine & _
                            "     IF (@MODE='I')" & Environment.NewLine & _
                            "            BEGIN" & Environment.NewLine & _
                            "            INSERT INTO dbo.FAC_COMPL_COTISATION" & Environment.NewLine & _
                            "                   (TypeTiers," & Environment.NewLine & _
                            "                    CdAnnee," & Environment.NewLine & _
                            "                    CdOrganisme," & Environment.NewLine & _
                            "                    CdTypeCotisation," & Environment.NewLine & _
                            "                    TypeFacture," & Environment.NewLine & _
                            "                    DtCreation," & Environment.NewLine & _
                            "                    Commentaire," & Environment.NewLine & _
                            "                    Categorie," & Environment.NewLine & _
                            "                    AdhNotifElectronique," & Environment.NewLine & _
                            "                    SectCL," & Environment.NewLine & _
                            "                    DtEditLivreBovin," & Environment.NewLine & _
                            "                    NbBovins," & Environment.NewLine & _
                            "                    NbPagesLivreBovin," & Environment.NewLine & _
                            "                    NbMvtPapier," & Environment.NewLine & _
                            "                    NbMvtElectronique," & Environment.NewLine & _
                            "                    NbMvtIgnore," & Environment.NewLine & _
                            "                    AvecRemise," & Environment.NewLine & _
                            "                    QuantiteRemise," & Environment.NewLine & _
                            "                    AvecRemiseNotifElectronique," & Environment.NewLine & _
                            "                    AvecPartASDA," & Environment.NewLine & _
                            "                    AvecPartGDS," & Environment.NewLine & _
                            "                    AvecPartFDSEA," & Environment.NewLine & _
                            "                    AvecPartEDE," & Environment.NewLine & _
                            "                    AvecPartCaisseSolidarite," & Environment.NewLine & _
                            "                    AvecRemboursementN98," & Environment.NewLine & _
                            "                    NbTotalN98," & Environment.NewLine & _
                            "                    NbRemboursementN98," & Environment.NewLine & _
                            "                    AvecCvoBovins," & Environment.NewLine & _
                            "                    UbeVache," & Environment.NewLine & _
                            "                    UbeAutreBovins," & Environment.NewLine & _
                            "                    AvecForfaitBovins," & Environment.NewLine & _
                            "                    AvecNbBovins," & Environment.NewLine & _
                            "                    AvecForfaitOC," & Environment.NewLine & _
                            "                    AvecForfaitCvoOC," & Environment.NewLine & _
                            "                    AvecCvoOvins," & Environment.NewLine & _
                            "                    AvecCvoCaprins," & Environment.NewLine & _
                            "                    AnneeRecensementOC," & Environment.NewLine & _
                            "                    OvinsLaitReproducteurs," & Environment.NewLine & _
                            "                    OvinsViandeReproducteurs," & Environment.NewLine & _
                            "                    CaprinsLaitReproducteurs," & Environment.NewLine & _
                            "                    CaprinsViandeReproducteurs," & Environment.NewLine & _
                            "                    OvinsEngraissesAnneePassee," & Environment.NewLine & _
                            "                    CaprinsEngraissesAnneePassee," & Environment.NewLine & _
                            "                    DtValeur," & Environment.NewLine & _
                            "                    NumDetenteur," & Environment.NewLine & _
                            "                    ModeNbBovins," & Environment.NewLine & _
                            "                    AvecAboNotifElec," & Environment.NewLine & _
                            "                    EstAboEstElevageBovin," & Environment.NewLine & _
                            "                    EstAboEstElevageOvin," & Environment.NewLine & _
                            "                    EstAboSiteNeutreBovin," & Environment.NewLine & _
                            "                    EstAboSiteNeutreOvin," & Environment.NewLine & _
                            "                    EstAboFTP," & Environment.NewLine & _
                            "                    AvecAboCPB," & Environment.NewLine & _
                            "                    AvecDocCircOC," & Environment.NewLine & _
                            "                    NbDocCircOC," & Environment.NewLine & _
                            "                    CdTransfertDetteAtm," & Environment.NewLine & _
                            "                    AvecForfaitElevageBovin," & Environment.NewLine & _
                            "                    AvecForfaitElevageBovinGDS," & Environment.NewLine & _
                            "                    AvecForfaitElevageVolaille," & Environment.NewLine & _
                            "                    AvecCvoVolaille," & Environment.NewLine & _
                            "                    AvecPartCaisseSolidarite2," & Environment.NewLine & _
                            "                    AvecFactBouclesN10," & Environment.NewLine & _
                            "                    NbBouclesN10HDX," & Environment.NewLine & _
                            "                    NbBouclesN10FDX," & Environment.NewLine & _
                            "                    AvecFactBouclesR2Elec," & Environment.NewLine & _
                            "                    NbBouclesR2HDX," & Environment.NewLine & _
                            "                    NbBouclesR2FDX," & Environment.NewLine & _
                            "                    NumeroTiers," & Environment.NewLine & _
                            "                    CdComplCotisTrfAtm," & Environment.NewLine & _
                            "                    CdOrganismePrest," & Environment.NewLine & _
                            "                    AvecForfaitCvoBovins," & Environment.NewLine & _
                            "                    AvecPartGdsAsdaRech," & Environment.NewLine & _
                            "                    AvecPartFMSE," & Environment.NewLine & _
                            "                    AvecPartCaisseCoupDur," & Environment.NewLine & _
                            "                    AvecForfaitElevageOcGds," & Environment.NewLine & _
                            "                    AvecPartGdsOC," & Environment.NewLine & _
                            "                    AvecPartFmseOC," & Environment.NewLine & _
                            "                    AvecNewForfaitCvoOC," & Environment.NewLine & _
                            "                    OvinsLaitNesAnneePassee," & Environment.NewLine & _
                            "                    OvinsViandeNesAnneePassee," & Environment.NewLine & _
                            "                    CaprinsLaitNesAnneePassee," & Environment.NewLine & _
                            "                    CaprinsViandeNesAnneePassee," & Environment.NewLine & _
                            "                    AvecCvoOvinsCaprins," & Environment.NewLine & _
                            "                    AvecPartAsdaVerte," & Environment.NewLine & _
                            "                    AvecPartAsdaJaune," & Environment.NewLine & _
                            "                    AvecPartAsdaVerteJaune," & Environment.NewLine & _
                            "                    AvecCaisseCoupDurVolaille," & Environment.NewLine & _
                            "                    NbCaisseCoupDurVolaille," & Environment.NewLine & _
                            "                    AvecFactMouvements," & Environment.NewLine & _
                            "                    DtMinAboNotifBovin," & Environment.NewLine & _
                            "                    AvecFactBouclesNaisBov," & Environment.NewLine & _
                            "                    AvecFactBouclesR2," & Environment.NewLine & _
                            "                    AvecFactBouclesN98," & Environment.NewLine & _
                            "                    NbBouclesN98," & Environment.NewLine & _
                            "                    AvecFactBouclesR2Conv," & Environment.NewLine & _
                            "                    NbBouclesR2Conv)" & Environment.NewLine & _
                            "            VALUES" & Environment.NewLine & _
                            "                   (@TypeTiers," & Environment.NewLine & _
                            "                    @CdAnnee," & Environment.NewLine & _
                            "                    @CdOrganisme," & Environment.NewLine & _
                            "                    @CdTypeCotisation," & Environment.NewLine & _
                            "                    @TypeFacture," & Environment.NewLine & _
                            "                    GETDATE()," & Environment.NewLine & _
                            "                    @Commentaire," & Environment.NewLine & _
                            "                    @Categorie," & Environment.NewLine & _
                            "                    @AdhNotifElectronique," & Environment.NewLine & _
                            "                    @SectCL," & Environment.NewLine & _
                            "                    @DtEditLivreBovin," & Environment.NewLine & _
                            "                    @NbBovins," & Environment.NewLine & _
                            "                    @NbPagesLivreBovin," & Environment.NewLine & _
                            "                    @NbMvtPapier," & Environment.NewLine & _
                            "                    @NbMvtElectronique," & Environment.NewLine & _
                            "                    @NbMvtIgnore," & Environment.NewLine & _
                            "                    @AvecRemise," & Environment.NewLine & _
                            "                    @QuantiteRemise," & Environment.NewLine & _
                            "                    @AvecRemiseNotifElectronique," & Environment.NewLine & _
                            "                    @AvecPartASDA," & Environment.NewLine & _
                            "                    @AvecPartGDS," & Environment.NewLine & _
                            "                    @AvecPartFDSEA," & Environment.NewLine & _
                            "                    @AvecPartEDE," & Environment.NewLine & _
                            "                    @AvecPartCaisseSolidarite," & Environment.NewLine & _
                            "                    @AvecRemboursementN98," & Environment.NewLine & _
                            "                    @NbTotalN98," & Environment.NewLine & _
                            "                    @NbRemboursementN98," & Environment.NewLine & _
                            "                    @AvecCvoBovins," & Environment.NewLine & _
                            "                    @UbeVache," & Environment.NewLine & _
                            "                    @UbeAutreBovins," & Environment.NewLine & _
                            "                    @AvecForfaitBovins," & Environment.NewLine & _
                            "                    @AvecNbBovins," & Environment.NewLine & _
                            "                    @AvecForfaitOC," & Environment.NewLine & _
                            "                    @AvecForfaitCvoOC," & Environment.NewLine & _
                            "                    @AvecCvoOvins," & Environment.NewLine & _
                            "                    @AvecCvoCaprins," & Environment.NewLine & _
                            "                    @AnneeRecensementOC," & Environment.NewLine & _
                            "                    @OvinsLaitReproducteurs," & Environment.NewLine & _
                            "                    @OvinsViandeReproducteurs," & Environment.NewLine & _
                            "                    @CaprinsLaitReproducteurs," & Environment.NewLine & _
                            "                    @CaprinsViandeReproducteurs," & Environment.NewLine & _
                            "                    @OvinsEngraissesAnneePassee," & Environment.NewLine & _
                            "                    @CaprinsEngraissesAnneePassee," & Environment.NewLine & _
                            "                    @DtValeur," & Environment.NewLine & _
                            "                    @NumDetenteur," & Environment.NewLine & _
                            "                    @ModeNbBovins," & Environment.NewLine & _
                            "                    @AvecAboNotifElec," & Environment.NewLine & _
                            "                    @EstAboEstElevageBovin," & Environment.NewLine & _
                            "                    @EstAboEstElevageOvin," & Environment.NewLine & _
                            "                    @EstAboSiteNeutreBovin," & Environment.NewLine & _
                            "                    @EstAboSiteNeutreOvin," & Environment.NewLine & _
                            "                    @EstAboFTP," & Environment.NewLine & _
                            "                    @AvecAboCPB," & Environment.NewLine & _
                            "                    @AvecDocCircOC," & Environment.NewLine & _
                            "                    @NbDocCircOC," & Environment.NewLine & _
                            "                    @CdTransfertDetteAtm," & Environment.NewLine & _
                            "                    @AvecForfaitElevageBovin," & Environment.NewLine & _
                            "                    @AvecForfaitElevageBovinGDS," & Environment.NewLine & _
                            "                    @AvecForfaitElevageVolaille," & Environment.NewLine & _
                            "                    @AvecCvoVolaille," & Environment.NewLine & _
                            "                    @AvecPartCaisseSolidarite2," & Environment.NewLine & _
                            "                    @AvecFactBouclesN10," & Environment.NewLine & _
                            "                    @NbBouclesN10HDX," & Environment.NewLine & _
                            "                    @NbBouclesN10FDX," & Environment.NewLine & _
                            "                    @AvecFactBouclesR2Elec," & Environment.NewLine & _
                            "                    @NbBouclesR2HDX," & Environment.NewLine & _
                            "                    @NbBouclesR2FDX," & Environment.NewLine & _
                            "                    @NumeroTiers," & Environment.NewLine & _
                            "                    @CdComplCotisTrfAtm," & Environment.NewLine & _
                            "                    @CdOrganismePrest," & Environment.NewLine & _
                            "                    @AvecForfaitCvoBovins," & Environment.NewLine & _
                            "                    @AvecPartGdsAsdaRech," & Environment.NewLine & _
                            "                    @AvecPartFMSE," & Environment.NewLine & _
                            "                    @AvecPartCaisseCoupDur," & Environment.NewLine & _
                            "                    @AvecForfaitElevageOcGds," & Environment.NewLine & _
                            "                    @AvecPartGdsOC," & Environment.NewLine & _
                            "                    @AvecPartFmseOC," & Environment.NewLine & _
                            "                    @AvecNewForfaitCvoOC," & Environment.NewLine & _
                            "                    @OvinsLaitNesAnneePassee," & Environment.NewLine & _
                            "                    @OvinsViandeNesAnneePassee," & Environment.NewLine & _
                            "                    @CaprinsLaitNesAnneePassee," & Environment.NewLine & _
                            "                    @CaprinsViandeNesAnneePassee," & Environment.NewLine & _
                            "                    @AvecCvoOvinsCaprins," & Environment.NewLine & _
                            "                    @AvecPartAsdaVerte," & Environment.NewLine & _
                            "                    @AvecPartAsdaJaune," & Environment.NewLine & _
                            "                    @AvecPartAsdaVerteJaune," & Environment.NewLine & _
                            "                    @AvecCaisseCoupDurVolaille," & Environment.NewLine & _
                            "                    @NbCaisseCoupDurVolaille," & Environment.NewLine & _
                            "                    @AvecFactMouvements," & Environment.NewLine & _
                            "                    @DtMinAboNotifBovin," & Environment.NewLine & _
                            "                    @AvecFactBouclesNaisBov," & Environment.NewLine & _
                            "                    @AvecFactBouclesR2," & Environment.NewLine & _
                            "                    @AvecFactBouclesN98," & Environment.NewLine & _
                            "                    @NbBouclesN98," & Environment.NewLine & _
                            "                    @AvecFactBouclesR2Conv," & Environment.NewLine & _
                            "                    @NbBouclesR2Conv)" & Environment.NewLine & _
                            "            SET @IdComplCotisation = SCOPE_IDENTITY();" & Environment.NewLine & _
                            "            END" & Environment.NewLine & Environment.NewLine & _
                            "     IF (@MODE='U')" & Environment.NewLine & _
                            "            UPDATE dbo.FAC_COMPL_COTISATION" & Environment.NewLine & _
                            "            SET TypeTiers=@TypeTiers," & Environment.NewLine & _
                            "                CdAnnee=@CdAnnee," & Environment.NewLine & _
                            "                CdOrganisme=@CdOrganisme," & Environment.NewLine & _
                            "                CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine & _
                            "                TypeFacture=@TypeFacture," & Environment.NewLine & _
                            "                Commentaire=@Commentaire," & Environment.NewLine & _
                            "                Categorie=@Categorie," & Environment.NewLine & _
                            "                AdhNotifElectronique=@AdhNotifElectronique," & Environment.NewLine & _
                            "                SectCL=@SectCL," & Environment.NewLine & _
                            "                DtEditLivreBovin=@DtEditLivreBovin," & Environment.NewLine & _
                            "                NbBovins=@NbBovins," & Environment.NewLine & _
                            "                NbPagesLivreBovin=@NbPagesLivreBovin," & Environment.NewLine & _
                            "                NbMvtPapier=@NbMvtPapier," & Environment.NewLine & _
                            "                NbMvtElectronique=@NbMvtElectronique," & Environment.NewLine & _
                            "                NbMvtIgnore=@NbMvtIgnore," & Environment.NewLine & _
                            "                AvecRemise=@AvecRemise," & Environment.NewLine & _
                            "                QuantiteRemise=@QuantiteRemise," & Environment.NewLine & _
                            "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine & _
                            "                AvecPartASDA=@AvecPartASDA," & Environment.NewLine & _
                            "                AvecPartGDS=@AvecPartGDS," & Environment.NewLine & _
                            "                AvecPartFDSEA=@AvecPartFDSEA," & Environment.NewLine & _
                            "                AvecPartEDE=@AvecPartEDE," & Environment.NewLine & _
                            "                AvecPartCaisseSolidarite=@AvecPartCaisseSolidarite," & Environment.NewLine & _
                            "                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine & _
                            "                NbTotalN98=@NbTotalN98," & Environment.NewLine & _
                            "                NbRemboursementN98=@NbRemboursementN98," & Environment.NewLine & _
                            "                AvecCvoBovins=@AvecCvoBovins," & Environment.NewLine & _
                            "                UbeVache=@UbeVache," & Environment.NewLine & _
                            "                UbeAutreBovins=@UbeAutreBovins," & Environment.NewLine & _
                            "                AvecForfaitBovins=@AvecForfaitBovins," & Environment.NewLine & _
                            "                AvecNbBovins=@AvecNbBovins," & Environment.NewLine & _
                            "                AvecForfaitOC=@AvecForfaitOC," & Environment.NewLine & _
                            "                AvecForfaitCvoOC=@AvecForfaitCvoOC," & Environment.NewLine & _
                            "                AvecCvoOvins=@AvecCvoOvins," & Environment.NewLine & _
                            "                AvecCvoCaprins=@AvecCvoCaprins," & Environment.NewLine & _
                            "                AnneeRecensementOC=@AnneeRecensementOC," & Environment.NewLine & _
                            "                OvinsLaitReproducteurs=@OvinsLaitReproducteurs," & Environment.NewLine & _
                            "                OvinsViandeReproducteurs=@OvinsViandeReproducteurs," & Environment.NewLine & _
                            "                CaprinsLaitReproducteurs=@CaprinsLaitReproducteurs," & Environment.NewLine & _
                            "                CaprinsViandeReproducteurs=@CaprinsViandeReproducteurs," & Environment.NewLine & _
                            "                OvinsEngraissesAnneePassee=@OvinsEngraissesAnneePassee," & Environment.NewLine & _
                            "                CaprinsEngraissesAnneePassee=@CaprinsEngraissesAnneePassee," & Environment.NewLine & _
                            "                DtValeur=@DtValeur," & Environment.NewLine & _
                            "                NumDetenteur=@NumDetenteur," & Environment.NewLine & _
                            "                ModeNbBovins=@ModeNbBovins," & Environment.NewLine & _
                            "                AvecAboNotifElec=@AvecAboNotifElec," & Environment.NewLine & _
                            "                EstAboEstElevageBovin=@EstAboEstElevageBovin," & Environment.NewLine & _
                            "                EstAboEstElevageOvin=@EstAboEstElevageOvin," & Environment.NewLine & _
                            "                EstAboSiteNeutreBovin=@EstAboSiteNeutreBovin," & Environment.NewLine & _
                            "                EstAboSiteNeutreOvin=@EstAboSiteNeutreOvin," & Environment.NewLine & _
                            "                EstAboFTP=@EstAboFTP," & Environment.NewLine & _
                            "                AvecAboCPB=@AvecAboCPB," & Environment.NewLine & _
                            "                AvecDocCircOC=@AvecDocCircOC," & Environment.NewLine & _
                            "                NbDocCircOC=@NbDocCircOC," & Environment.NewLine & _
                            "                CdTransfertDetteAtm=@CdTransfertDetteAtm," & Environment.NewLine & _
                            "                AvecForfaitElevageBovin=@AvecForfaitElevageBovin," & Environment.NewLine & _
                            "                AvecForfaitElevageBovinGDS=@AvecForfaitElevageBovinGDS," & Environment.NewLine & _
                            "                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille," & Environment.NewLine & _
                            "                AvecCvoVolaille=@AvecCvoVolaille," & Environment.NewLine & _
                            "                AvecPartCaisseSolidarite2=@AvecPartCaisseSolidarite2," & Environment.NewLine & _
                            "                AvecFactBouclesN10=@AvecFactBouclesN10," & Environment.NewLine & _
                            "                NbBouclesN10HDX=@NbBouclesN10HDX," & Environment.NewLine & _
                            "                NbBouclesN10FDX=@NbBouclesN10FDX," & Environment.NewLine & _
                            "                AvecFactBouclesR2Elec=@AvecFactBouclesR2Elec," & Environment.NewLine & _
                            "                NbBouclesR2HDX=@NbBouclesR2HDX," & Environment.NewLine & _
                            "                NbBouclesR2FDX=@NbBouclesR2FDX," & Environment.NewLine & _
                            "                NumeroTiers=@NumeroTiers," & Environment.NewLine & _
                            "                CdComplCotisTrfAtm=@CdComplCotisTrfAtm," & Environment.NewLine & _
                            "                CdOrganismePrest=@CdOrganismePrest," & Environment.NewLine & _
                            "                AvecForfaitCvoBovins=@AvecForfaitCvoBovins," & Environment.NewLine & _
                            "                AvecPartGdsAsdaRech=@AvecPartGdsAsdaRech," & Environment.NewLine & _
                            "                AvecPartFMSE=@AvecPartFMSE," & Environment.NewLine & _
                            "                AvecPartCaisseCoupDur=@AvecPartCaisseCoupDur," & Environment.NewLine & _
                            "                AvecForfaitElevageOcGds=@AvecForfaitElevageOcGds," & Environment.NewLine & _
                            "                AvecPartGdsOC=@AvecPartGdsOC," & Environment.NewLine & _
                            "                AvecPartFmseOC=@AvecPartFmseOC," & Environment.NewLine & _
                            "                AvecNewForfaitCvoOC=@AvecNewForfaitCvoOC," & Environment.NewLine & _
                            "                OvinsLaitNesAnneePassee=@OvinsLaitNesAnneePassee," & Environment.NewLine & _
                            "                OvinsViandeNesAnneePassee=@OvinsViandeNesAnneePassee," & Environment.NewLine & _
                            "                CaprinsLaitNesAnneePassee=@CaprinsLaitNesAnneePassee," & Environment.NewLine & _
                            "                CaprinsViandeNesAnneePassee=@CaprinsViandeNesAnneePassee," & Environment.NewLine & _
                            "                AvecCvoOvinsCaprins=@AvecCvoOvinsCaprins," & Environment.NewLine & _
                            "                AvecPartAsdaVerte=@AvecPartAsdaVerte," & Environment.NewLine & _
                            "                AvecPartAsdaJaune=@AvecPartAsdaJaune," & Environment.NewLine & _
                            "                AvecPartAsdaVerteJaune=@AvecPartAsdaVerteJaune," & Environment.NewLine & _
                            "                AvecCaisseCoupDurVolaille=@AvecCaisseCoupDurVolaille," & Environment.NewLine & _
                            "                NbCaisseCoupDurVolaille=@NbCaisseCoupDurVolaille," & Environment.NewLine & _
                            "                AvecFactMouvements=@AvecFactMouvements," & Environment.NewLine & _
                            "                DtMinAboNotifBovin=@DtMinAboNotifBovin," & Environment.NewLine & _
                            "                AvecFactBouclesNaisBov=@AvecFactBouclesNaisBov," & Environment.NewLine & _
                            "                AvecFactBouclesR2=@AvecFactBouclesR2," & Environment.NewLine & _
                            "                AvecFactBouclesN98=@AvecFactBouclesN98," & Environment.NewLine & _
                            "                NbBouclesN98=@NbBouclesN98," & Environment.NewLine & _
                            "                AvecFactBouclesR2Conv=@AvecFactBouclesR2Conv," & Environment.NewLine & _
                            "                NbBouclesR2Conv=@NbBouclesR2Conv" & Environment.NewLine & _
                            "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine & Environment.NewLine & _
                            "     IF (@MODE='D')" & Environment.NewLine & _
                            "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine & _
                            "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine & Environment.NewLine & _
                            "END")

            ' ALTER VIEW replaces the whole definition, options included, so WITH SCHEMABINDING
            ' must be restated here. Leaving it out would quietly turn this into an unbound view.
            EnqueueWithInfo("ALTER VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine & _
                            "WITH SCHEMABINDING" & Environment.NewLine & _
                            "AS" & Environment.NewLine & _
                            "  SELECT f.IdFacture," & Environment.NewLine & _
                            "         f.TypeTiers," & Environment.NewLine & _
                            "         f.NumeroTiers," & Environment.NewLine & _
                            "         f.NumDetenteur," & Environment.NewLine & _
                            "         f.TypeFacture," & Environment.NewLine & _
                            "         f.Annee," & Environment.NewLine & _
                            "         f.NumOrdre," & Environment.NewLine & _
                            "         f.CdOrganisme," & Environment.NewLine & _
                            "         f.Destinataire1," & Environment.NewLine & _
                            "         f.Destinataire2," & Environment.NewLine & _
                            "         f.ComplAdresse," & Environment.NewLine & _
                            "         f.AdresseVoie," & Environment.NewLine & _
                            "         f.DistribSpeciale," & Environment.NewLine & _
                            "         f.CPostal," & Environment.NewLine & _
                            "         f.Commune," & Environment.NewLine & _
                            "         f.Pays," & Environment.NewLine & _
                            "         f.DtCreation," & Environment.NewLine & _
                            "         f.UserCreation," & Environment.NewLine & _
                            "         f.OrigineCreation," & Environment.NewLine & _
                            "         f.DtMiseEnFact," & Environment.NewLine & _
                            "         f.CdDemandeFact," & Environment.NewLine & _
                            "         f.DtLimitePaiement," & Environment.NewLine & _
                            "         f.Annule," & Environment.NewLine & _
                            "         f.DtValeur," & Environment.NewLine & _
                            "         f.Statut," & Environment.NewLine & _
                            "         f.DtAnnulation," & Environment.NewLine & _
                            "         f.MotifAnnulation," & Environment.NewLine & _
                            "         f.UserAnnulation," & Environment.NewLine & _
                            "         f.Observations," & Environment.NewLine & _
                            "         f.SectCL," & Environment.NewLine & _
                            "         f.MoisCL," & Environment.NewLine & _
                            "         f.DtRealisationPrestation," & Environment.NewLine & _
                            "         f.CdCommande," & Environment.NewLine & _
                            "         f.CdComplCotisation," & Environment.NewLine & _
                            "         f.CdPrestation," & Environment.NewLine & _
                            "         f.CdLotPaiements," & Environment.NewLine & _
                            "         f.OrdreLotPaiements," & Environment.NewLine & _
                            "         f.CodePrestation," & Environment.NewLine & _
                            "         f.CategoriePrestation," & Environment.NewLine & _
                            "         f.LibPrestation," & Environment.NewLine & _
                            "         f.LibTypeFacture," & Environment.NewLine & _
                            "         f.LibOrigineCreation," & Environment.NewLine & _
                            "         f.LibStatutLong," & Environment.NewLine & _
                            "         f.LibStatutCourt," & Environment.NewLine & _
                            "         f.CodeComptabilite," & Environment.NewLine & _
                            "         f.LibOrganismeNomCourt," & Environment.NewLine & _
                            "         f.LibOrganismeNomLong," & Environment.NewLine & _
                            "         f.NbArticles," & Environment.NewLine & _
                            "         f.BrutHT," & Environment.NewLine & _
                            "         f.BrutTVA," & Environment.NewLine & _
                            "         f.BrutTTC," & Environment.NewLine & _
                            "         f.RemiseHT," & Environment.NewLine & _
                            "         f.RemiseTVA," & Environment.NewLine & _
                            "         f.RemiseTTC," & Environment.NewLine & _
                            "         f.NetHT," & Environment.NewLine & _
                            "         f.NetTVA," & Environment.NewLine & _
                            "         f.NetTTC," & Environment.NewLine & _
                            "         f.NbPaiements," & Environment.NewLine & _
                            "         f.DerniereDatePaiement," & Environment.NewLine & _
                            "         f.TotalPaye," & Environment.NewLine & _
                            "         f.ResteAPayer," & Environment.NewLine & _
                            "         f.CdBordereauATM," & Environment.NewLine & _
                            "         f.CdMuseTitre," & Environment.NewLine & _
                            "         f.AjustementSuiteTitre," & Environment.NewLine & _
                            "         f.BellemexCleRdo," & Environment.NewLine & _
                            "         f.BellemexUserCreation," & Environment.NewLine & _
                            "         f.CdComptabilite," & Environment.NewLine & _
                            "         f.Exercice," & Environment.NewLine & _
                            "         f.DtTitre," & Environment.NewLine & _
                            "         f.NumTitre," & Environment.NewLine & _
                            "         f.TotalTtcTitre," & Environment.NewLine & _
                            "         f.ResteAPayerTitre," & Environment.NewLine & _
                            "         f.DtDerniereRelance," & Environment.NewLine & _
                            "         f.NiveauRelance," & Environment.NewLine & _
                            "         c.CdTypeCotisation," & Environment.NewLine & _
                            "         c.Commentaire," & Environment.NewLine & _
                            "         c.Categorie," & Environment.NewLine & _
                            "         c.AdhNotifElectronique," & Environment.NewLine & _
                            "         c.DtEditLivreBovin," & Environment.NewLine & _
                            "         c.NbBovins," & Environment.NewLine & _
                            "         c.NbPagesLivreBovin," & Environment.NewLine & _
                            "         c.NbMvtPapier," & Environment.NewLine & _
                            "         c.NbMvtElectronique," & Environment.NewLine & _
                            "         c.NbMvtIgnore," & Environment.NewLine & _
                            "         (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)) AS NbMvtTotal," & Environment.NewLine & _
                            "         (CASE (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0))" & Environment.NewLine & _
                            "          WHEN 0" & Environment.NewLine & _
                            "          THEN 0" & Environment.NewLine & _
                            "          ELSE CONVERT(decimal(5,0),ISNULL(c.NbMvtElectronique,0)) / CONVERT(decimal(5,0),(ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)))" & Environment.NewLine & _
                            "          END) AS TauxNotifElectronique," & Environment.NewLine & _
                            "         c.AvecRemise," & Environment.NewLine & _
                            "         c.QuantiteRemise," & Environment.NewLine & _
                            "         c.AvecRemiseNotifElectronique," & Environment.NewLine & _
                            "         c.AvecPartASDA," & Environment.NewLine & _
                            "         c.AvecPartGDS," & Environment.NewLine & _
                            "         c.AvecPartFDSEA," & Environment.NewLine & _
                            "         c.AvecPartEDE," & Environment.NewLine & _
                            "         c.AvecPartCaisseSolidarite," & Environment.NewLine & _
                            "         c.AvecRemboursementN98," & Environment.NewLine & _
                            "         c.NbTotalN98," & Environment.NewLine & _
                            "         c.NbRemboursementN98," & Environment.NewLine & _
                            "         c.AvecCvoBovins," & Environment.NewLine & _
                            "         c.UbeVache," & Environment.NewLine & _
                            "         c.UbeAutreBovins," & Environment.NewLine & _
                            "         c.AvecForfaitBovins," & Environment.NewLine & _
                            "         c.AvecNbBovins," & Environment.NewLine & _
                            "         c.AvecForfaitOC," & Environment.NewLine & _
                            "         c.AvecForfaitCvoOC," & Environment.NewLine & _
                            "         c.AvecCvoOvins," & Environment.NewLine & _
                            "         c.AvecCvoCaprins," & Environment.NewLine & _
                            "         c.AnneeRecensementOC," & Environment.NewLine & _
                            "         c.OvinsLaitReproducteurs," & Environment.NewLine & _
                            "         c.OvinsViandeReproducteurs," & Environment.NewLine & _
                            "         c.CaprinsLaitReproducteurs," & Environment.NewLine & _
                            "         c.CaprinsViandeReproducteurs," & Environment.NewLine & _
                            "         c.OvinsEngraissesAnneePassee," & Environment.NewLine & _
                            "         c.CaprinsEngraissesAnneePassee," & Environment.NewLine & _
                            "         c.ModeNbBovins," & Environment.NewLine & _
                            "         c.AvecAboNotifElec," & Environment.NewLine & _
                            "         c.EstAboEstElevageBovin," & Environment.NewLine & _
                            "         c.EstAboEstElevageOvin," & Environment.NewLine & _
                            "         c.EstAboSiteNeutreBovin," & Environment.NewLine & _
                            "         c.EstAboSiteNeutreOvin," & Environment.NewLine & _
                            "         c.EstAboFTP," & Environment.NewLine & _
                            "         c.AvecAboCPB," & Environment.NewLine & _
                            "         c.AvecDocCircOC," & Environment.NewLine & _
                            "         c.NbDocCircOC," & Environment.NewLine & _
                            "         c.CdTransfertDetteAtm," & Environment.NewLine & _
                            "         c.AvecForfaitElevageBovin," & Environment.NewLine & _
                            "         c.AvecForfaitElevageBovinGDS," & Environment.NewLine & _
                            "         c.AvecForfaitElevageVolaille," & Environment.NewLine & _
                            "         c.AvecCvoVolaille," & Environment.NewLine & _
                            "         c.AvecPartCaisseSolidarite2," & Environment.NewLine & _
                            "         c.AvecFactBouclesN10," & Environment.NewLine & _
                            "         c.NbBouclesN10HDX," & Environment.NewLine & _
                            "         c.NbBouclesN10FDX," & Environment.NewLine & _
                            "         c.AvecFactBouclesR2Elec," & Environment.NewLine & _
                            "         c.NbBouclesR2HDX," & Environment.NewLine & _
                            "         c.NbBouclesR2FDX," & Environment.NewLine & _
                            "         ISNULL(vol.NbElements, 0) AS NbElementsVolaille," & Environment.NewLine & _
                            "         c.CdComplCotisTrfAtm," & Environment.NewLine & _
                            "         c.CdOrganismePrest," & Environment.NewLine & _
                            "         c.AvecForfaitCvoBovins," & Environment.NewLine & _
                            "         c.AvecPartGdsAsdaRech," & Environment.NewLine & _
                            "         c.AvecPartFMSE," & Environment.NewLine & _
                            "         c.AvecPartCaisseCoupDur," & Environment.NewLine & _
                            "         c.AvecForfaitElevageOcGds," & Environment.NewLine & _
                            "         c.AvecPartGdsOC," & Environment.NewLine & _
                            "         c.AvecPartFmseOC," & Environment.NewLine & _
                            "         c.AvecNewForfaitCvoOC," & Environment.NewLine & _
                            "         c.OvinsLaitNesAnneePassee," & Environment.NewLine & _
                            "         c.OvinsViandeNesAnneePassee," & Environment.NewLine & _
                            "         c.CaprinsLaitNesAnneePassee," & Environment.NewLine & _
                            "         c.CaprinsViandeNesAnneePassee," & Environment.NewLine & _
                            "         c.AvecCvoOvinsCaprins," & Environment.NewLine & _
                            "         c.AvecCaisseCoupDurVolaille," & Environment.NewLine & _
                            "         c.NbCaisseCoupDurVolaille," & Environment.NewLine & _
                            "         c.AvecFactMouvements," & Environment.NewLine & _
                            "         c.DtMinAboNotifBovin," & Environment.NewLine & _
                            "         c.AvecFactBouclesNaisBov," & Environment.NewLine & _
                            "         c.AvecFactBouclesR2," & Environment.NewLine & _
                            "         c.AvecFactBouclesN98," & Environment.NewLine & _
                            "         c.NbBouclesN98," & Environment.NewLine & _
                            "         c.AvecFactBouclesR2Conv," & Environment.NewLine & _
                            "         c.NbBouclesR2Conv" & Environment.NewLine & _
                            "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine & _
                            "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine & _
                            "  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & Environment.NewLine & _
                            "             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine & _
                            "             GROUP BY CdComplCotisation) vol" & Environment.NewLine & _
                            "  ON vol.CdComplCotisation = c.IdComplCotisation;")
        End Sub

        ''' <summary>
        ''' Adds the four ear-tag flags to FAC_TYPE_COTISATION and restates
        ''' Action_FAC_TYPE_COTISATION with them. The flag names match those on
        ''' FAC_COMPL_COTISATION, and this table gets no count columns.
        ''' </summary>
        Private Sub Update_FAC_TYPE_COTISATION()
            ' These four columns must exist before the ALTER PROCEDURE below, whose INSERT and
            ' UPDATE name them.
            EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "AvecFactBouclesNaisBov", "bit", True, False, "0")
            ' Each flag here gets the same name, type and further arguments (True, False, "0") as
            ' on FAC_COMPL_COTISATION, so whatever those arguments select in EnqueueCreateColumn
            ' applies equally to both tables. In the procedure below, the 'U' branch sets every
            ' listed column, this one included, on each call. A caller that passes NULL for this
            ' flag therefore clears the stored value instead of leaving it unchanged.
            EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "AvecFactBouclesR2", "bit", True, False, "0")
            ' Action_FAC_TYPE_COTISATION gives its four new parameters no defaults. After the
            ' ALTER, every caller must pass @AvecFactBouclesNaisBov, @AvecFactBouclesR2,
            ' @AvecFactBouclesN98 and @AvecFactBouclesR2Conv in addition to the existing ones. A
            ' call built for the previous parameter list fails with a missing-parameter error
            ' rather than running with the new flags unset.
            EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "AvecFactBouclesN98", "bit", True, False, "0")
            ' This is the last of the four columns, and it matches the last parameter, the last
            ' INSERT column and the last SET entry of the ALTER below. Keeping that order in all
            ' four places makes the position-matched INSERT lists easy to check. In 'I' mode the
            ' procedure sets @IdTypeCotisation from SCOPE_IDENTITY(), which takes the identity
            ' from this scope, so an insert made by a trigger does not change it. In 'U' and 'D'
            ' modes an id that matches no row changes nothing and raises no error. A @MODE other
            ' than 'I', 'U' or 'D' runs no branch.
            EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "AvecFactBouclesR2Conv", "bit", True, False, "0")

            ' Like the FAC_COMPL_COTISATION procedure, this ALTER restates the full definition,
            ' keeps existing permissions, and fails if the procedure does not exist. It must run
            ' after the four EnqueueCreateColumn calls above, because compilation checks the new
            ' column names.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TYPE_COTISATION" & Environment.NewLine & _
                            "       @MODE char(1)," & Environment.NewLine & _
                            "       @IdTypeCotisation int OUTPUT," & Environment.NewLine & _
                            "       @CdCampagne char(2)," & Environment.NewLine & _
                            "       @Espece char(2)," & Environment.NewLine & _
                            "       @CdOrganisme char(5)," & Environment.NewLine & _
                            "       @CdPrestation int," & Environment.NewLine & _
                            "       @TauxMinRemiseNotifElectronique int," & Environment.NewLine & _
                            "       @AvecRemiseNotifElectronique bit," & Environment.NewLine & _
                            "       @MinNbBovins decimal(8,2)," & Environment.NewLine & _
                            "       @MaxNbBovins decimal(8,2)," & Environment.NewLine & _
                            "       @Libelle varchar(100)," & Environment.NewLine & _
                            "       @ModeSelection varchar(4)," & Environment.NewLine & _
                            "       @DepartementSelection varchar(2)," & Environment.NewLine & _
                            "       @SousTypeCotisation varchar(4)," & Environment.NewLine & _
                            "       @AvecRemboursementN98 bit," & Environment.NewLine & _
                            "       @FranchiseRemboursementN98 int," & Environment.NewLine & _
                            "       @DtRechActifOC datetime," & Environment.NewLine & _
                            "       @OnlyActifsDtJour bit," & Environment.NewLine & _
                            "       @AvecForfaitNotifElec bit," & Environment.NewLine & _
                            "       @AvecCotisationCPB bit," & Environment.NewLine & _
                            "       @AvecDocCircOC bit," & Environment.NewLine & _
                            "       @AvecForfaitElevageVolaille bit," & Environment.NewLine & _
                            "       @AvecDetailVolaille bit," & Environment.NewLine & _
                            "       @AvecFactBouclesN10 bit," & Environment.NewLine & _
                            "       @AvecFactBouclesR2Elec bit," & Environment.NewLine & _
                            "       @NbBovinsArrondi bit," & Environment.NewLine & _
                            "       @AvecArticleFacultatif bit," & Environment.NewLine & _
                            "       @CodeBarreVersion int," & Environment.NewLine & _
                            "       @TitreArticleFacultatif varchar(30)," & Environment.NewLine & _
                            "       @CdTypeCotisTrfAtm int," & Environment.NewLine & _
                            "       @CdOrganismePrest char(5)," & Environment.NewLine & _
                            "       @ForcerDateValeur bit," & Environment.NewLine & _
                            "       @DateValeurForcee datetime," & Environment.NewLine & _
                            "       @UseDtMiseFact bit," & Environment.NewLine & _
                            "       @AvecCaisseCoupDurVolaille bit," & Environment.NewLine & _
                            "       @AvecFactMouvements bit," & Environment.NewLine & _
                            "       @AvecFactBouclesNaisBov bit," & Environment.NewLine & _
                            "       @AvecFactBouclesR2 bit," & Environment.NewLine & _
                            "       @AvecFactBouclesN98 bit," & Environment.NewLine & _
                            "       @AvecFactBouclesR2Conv bit" & Environment.NewLine & _
                            "AS" & Environment.NewLine & _
                            "BEGIN" & Environment.NewLine & _
                            "     IF (@MODE='I')" & Environment.NewLine & _
                            "            BEGIN" & Environment.NewLine & _
                            "            INSERT INTO dbo.FAC_TYPE_COTISATION" & Environment.NewLine & _
                            "                   (CdCampagne," & Environment.NewLine & _
                            "                    Espece," & Environment.NewLine & _
                            "                    CdOrganisme," & Environment.NewLine & _
                            "                    CdPrestation," & Environment.NewLine & _
                            "                    TauxMinRemiseNotifElectronique," & Environment.NewLine & _
                            "                    AvecRemiseNotifElectronique," & Environment.NewLine & _
                            "                    MinNbBovins," & Environment.NewLine & _
                            "                    MaxNbBovins," & Environment.NewLine & _
                            "                    Libelle," & Environment.NewLine & _
                            "                    ModeSelection," & Environment.NewLine & _
                            "                    DepartementSelection," & Environment.NewLine & _
                            "                    SousTypeCotisation," & Environment.NewLine & _
                            "                    AvecRemboursementN98," & Environment.NewLine & _
                            "                    FranchiseRemboursementN98," & Environment.NewLine & _
                            "                    DtRechActifOC," & Environment.NewLine & _
                            "                    OnlyActifsDtJour," & Environment.NewLine & _
                            "                    AvecForfaitNotifElec," & Environment.NewLine & _
                            "                    AvecCotisationCPB," & Environment.NewLine & _
                            "                    AvecDocCircOC," & Environment.NewLine & _
                            "                    AvecForfaitElevageVolaille," & Environment.NewLine & _
                            "                    AvecDetailVolaille," & Environment.NewLine & _
                            "                    AvecFactBouclesN10," & Environment.NewLine & _
                            "                    AvecFactBouclesR2Elec," & Environment.NewLine & _
                            "                    NbBovinsArrondi," & Environment.NewLine & _
                            "                    AvecArticleFacultatif," & Environment.NewLine & _
                            "                    CodeBarreVersion," & Environment.NewLine & _
                            "                    TitreArticleFacultatif," & Environment.NewLine & _
                            "                    CdTypeCotisTrfAtm," & Environment.NewLine & _
                            "                    CdOrganismePrest," & Environment.NewLine & _
                            "                    ForcerDateValeur," & Environment.NewLine & _
                            "                    DateValeurForcee," & Environment.NewLine & _
                            "                    UseDtMiseFact," & Environment.NewLine & _
                            "                    AvecCaisseCoupDurVolaille," & Environment.NewLine & _
                            "                    AvecFactMouvements," & Environment.NewLine & _
                            "                    AvecFactBouclesNaisBov," & Environment.NewLine & _
                            "                    AvecFactBouclesR2," & Environment.NewLine & _
                            "                    AvecFactBouclesN98," & Environment.NewLine & _
                            "                    AvecFactBouclesR2Conv)" & Environment.NewLine & _
                            "            VALUES" & Environment.NewLine & _
                            "                   (@CdCampagne," & Environment.NewLine & _
                            "                    @Espece," & Environment.NewLine & _
                            "                    @CdOrganisme," & Environment.NewLine & _
                            "                    @CdPrestation," & Environment.NewLine & _
                            "                    @TauxMinRemiseNotifElectronique," & Environment.NewLine & _
                            "                    @AvecRemiseNotifElectronique," & Environment.NewLine & _
                            "                    @MinNbBovins," & Environment.NewLine & _
                            "                    @MaxNbBovins," & Environment.NewLine & _
                            "                    @Libelle," & Environment.NewLine & _
                            "                    @ModeSelection," & Environment.NewLine & _
                            "                    @DepartementSelection," & Environment.NewLine & _
                            "                    @SousTypeCotisation," & Environment.NewLine & _
                            "                    @AvecRemboursementN98," & Environment.NewLine & _
                            "                    @FranchiseRemboursementN98," & Environment.NewLine & _
                            "                    @DtRechActifOC," & Environment.NewLine & _
                            "                    @OnlyActifsDtJour," & Environment.NewLine & _
                            "                    @AvecForfaitNotifElec," & Environment.NewLine & _
                            "                    @AvecCotisationCPB," & Environment.NewLine & _
                            "                    @AvecDocCircOC," & Environment.NewLine & _
                            "                    @AvecForfaitElevageVolaille," & Environment.NewLine & _
                            "                    @AvecDetailVolaille," & Environment.NewLine & _
                            "                    @AvecFactBouclesN10," & Environment.NewLine & _
                            "                    @AvecFactBouclesR2Elec," & Environment.NewLine & _
                            "                    @NbBovinsArrondi," & Environment.NewLine & _
                            "                    @AvecArticleFacultatif," & Environment.NewLine & _
                            "                    @CodeBarreVersion," & Environment.NewLine & _
                            "                    @TitreArticleFacultatif," & Environment.NewLine & _
                            "                    @CdTypeCotisTrfAtm," & Environment.NewLine & _
                            "                    @CdOrganismePrest," & Environment.NewLine & _
                            "                    @ForcerDateValeur," & Environment.NewLine & _
                            "                    @DateValeurForcee," & Environment.NewLine & _
                            "                    @UseDtMiseFact," & Environment.NewLine & _
                            "                    @AvecCaisseCoupDurVolaille," & Environment.NewLine & _
                            "                    @AvecFactMouvements," & Environment.NewLine & _
                            "                    @AvecFactBouclesNaisBov," & Environment.NewLine & _
                            "                    @AvecFactBouclesR2," & Environment.NewLine & _
                            "                    @AvecFactBouclesN98," & Environment.NewLine & _
                            "                    @AvecFactBouclesR2Conv);" & Environment.NewLine & _
                            "            SET @IdTypeCotisation = SCOPE_IDENTITY();" & Environment.NewLine & _
                            "     		END" & Environment.NewLine & Environment.NewLine & _
                            "     IF (@MODE='U')" & Environment.NewLine & _
                            "            UPDATE dbo.FAC_TYPE_COTISATION" & Environment.NewLine & _
                            "            SET CdCampagne=@CdCampagne," & Environment.NewLine & _
                            "                Espece=@Espece," & Environment.NewLine & _
                            "                CdOrganisme=@CdOrganisme," & Environment.NewLine & _
                            "                CdPrestation=@CdPrestation," & Environment.NewLine & _
                            "                TauxMinRemiseNotifElectronique=@TauxMinRemiseNotifElectronique," & Environment.NewLine & _
                            "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine & _
                            "                MinNbBovins=@MinNbBovins," & Environment.NewLine & _
                            "                MaxNbBovins=@MaxNbBovins," & Environment.NewLine & _
                            "                Libelle=@Libelle," & Environment.NewLine & _
                            "                ModeSelection=@ModeSelection," & Environment.NewLine & _
                            "                DepartementSelection=@DepartementSelection," & Environment.NewLine & _
                            "                SousTypeCotisation=@SousTypeCotisation," & Environment.NewLine & _
                            "                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine & _
                            "                FranchiseRemboursementN98=@FranchiseRemboursementN98," & Environment.NewLine & _
                            "                DtRechActifOC=@DtRechActifOC," & Environment.NewLine & _
                            "                OnlyActifsDtJour=@OnlyActifsDtJour," & Environment.NewLine & _
                            "                AvecForfaitNotifElec=@AvecForfaitNotifElec," & Environment.NewLine & _
                            "                AvecCotisationCPB=@AvecCotisationCPB," & Environment.NewLine & _
                            "                AvecDocCircOC=@AvecDocCircOC," & Environment.NewLine & _
                            "                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille," & Environment.NewLine & _
                            "                AvecDetailVolaille=@AvecDetailVolaille," & Environment.NewLine & _
                            "                AvecFactBouclesN10=@AvecFactBouclesN10," & Environment.NewLine & _
                            "                AvecFactBouclesR2Elec=@AvecFactBouclesR2Elec," & Environment.NewLine & _
                            "                NbBovinsArrondi=@NbBovinsArrondi," & Environment.NewLine & _
                            "                AvecArticleFacultatif=@AvecArticleFacultatif," & Environment.NewLine & _
                            "                CodeBarreVersion=@CodeBarreVersion," & Environment.NewLine & _
                            "                TitreArticleFacultatif=@TitreArticleFacultatif," & Environment.NewLine & _
                            "                CdTypeCotisTrfAtm=@CdTypeCotisTrfAtm," & Environment.NewLine & _
                            "                CdOrganismePrest=@CdOrganismePrest," & Environment.NewLine & _
                            "                ForcerDateValeur=@ForcerDateValeur," & Environment.NewLine & _
                            "                DateValeurForcee=@DateValeurForcee," & Environment.NewLine & _
                            "                UseDtMiseFact=@UseDtMiseFact," & Environment.NewLine & _
                            "                AvecCaisseCoupDurVolaille=@AvecCaisseCoupDurVolaille," & Environment.NewLine & _
                            "                AvecFactMouvements=@AvecFactMouvements," & Environment.NewLine & _
                            "                AvecFactBouclesNaisBov=@AvecFactBouclesNaisBov," & Environment.NewLine & _
                            "                AvecFactBouclesR2=@AvecFactBouclesR2," & Environment.NewLine & _
                            "                AvecFactBouclesN98=@AvecFactBouclesN98," & Environment.NewLine & _
                            "                AvecFactBouclesR2Conv=@AvecFactBouclesR2Conv" & Environment.NewLine & _
                            "            WHERE IdTypeCotisation=@IdTypeCotisation;" & Environment.NewLine & Environment.NewLine & _
                            "     IF (@MODE='D')" & Environment.NewLine & _
                            "            DELETE FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine & _
                            "            WHERE IdTypeCotisation = @IdTypeCotisation;" & Environment.NewLine & Environment.NewLine & _
                            "END")
        End Sub

    End Class

End Namespace
