Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Upgrades the schema from version 102 to 103 by queuing SQL statements; this class never
    ''' executes any of them itself. Every statement is an ALTER or an added column or row. The
    ''' objects it names must therefore already exist as they stood at version 102, because an ALTER
    ''' against a missing object fails.
    ''' </summary>
    Friend NotInheritable Class Version0102To0103Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Each construction calls InterServicesDataWorker.NewInstance() and creates a new
        ''' InterServicesDataChecker, then hands both to BaseSqlServerUpdater along with 102 and
        ''' 103. Nothing is queued here. Statements are added only in FillSqlCommands, and because
        ''' that method is Protected, outside code cannot call it directly on this type. The class
        ''' is Friend and NotInheritable, so only code in its own assembly can create it, and no
        ''' subclass can change the step list. A later step that moves the schema further would be a
        ''' separate updater whose first number matches the 103 passed here.
        ''' </summary>
        Public Sub New()
            ' The two numbers are the version this step starts from and the version it leaves
            ' behind.
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       102, 103)
        End Sub

        ''' <summary>
        ''' Within each step, columns are queued before the procedure and views that name them. Only
        ''' the first two steps touch the same kind of objects, and each works on its own table. The
        ''' reference rows and the lookup procedure depend on none of the added columns.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' This queues three statements in a fixed order: the new column, then the procedure
            ' ALTER, then the view ALTER. The view's last select column, c.AvecForfaitCvoBovins,
            ' and both lists in the procedure name that column, so the order inside the method
            ' matters. Nothing in this method reads FAC_BILAN_CVO, REF_DIVERS or
            ' FAC_TYPE_COTISATION, so its position among the four calls is not forced by any
            ' dependency. ALTER, unlike a drop and re-create, keeps the permissions already
            ' granted on the procedure and the view. The view also reads dbo.V_FAC_FACTURE, which
            ' no step here alters, so it must already have every f. column listed.
            MajComplCotisation()
            ' Five columns are queued first, then the Action_FAC_BILAN_CVO ALTER, then one ALTER
            ' VIEW for each link key column: CdBordereau, CdTransfertDetteAtm, CdBordereauATM,
            ' CdBordereauATMDetail, CdComplCotisation and CdFacture. Every statement here touches
            ' only FAC_BILAN_CVO and the objects built on it, so this step does not depend on the
            ' column added by the previous call. The procedure and views name all five new
            ' columns, so none of the ALTERs can come before the last EnqueueCreateColumn. Because
            ' these are ALTERs, the existing permissions on the procedure and views are kept. A
            ' new key view added later would need the same select list restated.
            MajBilanCvo()
            ' The two rows use plain Enqueue, not EnqueueWithInfo as the schema statements do.
            ' They name none of the columns added above, so running them before or after the
            ' column steps gives the same result. Both ValRef codes are plain literals that are
            ' written exactly as shown. Any code that reads these entries back by CodeRef and
            ' ValRef must use the same strings with the same case and length. Otherwise it finds
            ' nothing, or finds the wrong entry under a collation that treats the strings
            ' differently.
            MajTbRef()
            ' This step is queued last, but it reads no column that this version adds, so its
            ' position is not required by the earlier statements. ALTER requires the procedure to
            ' already exist under this exact name and keeps the permissions already granted on it.
            ' The parameter list is restated in full, so a caller that passed fewer or differently
            ' named parameters before must match these four. The result set is whatever SELECT *
            ' yields at run time, so a reader should bind by column name rather than by ordinal.
            MajTypeCotisation()
        End Sub

        ''' <summary>
        ''' Adds AvecForfaitCvoBovins to FAC_COMPL_COTISATION. It then restates
        ''' Action_FAC_COMPL_COTISATION and V_FAC_FACTURE_COTISATION in full, with the new column
        ''' appended at the end of every list.
        ''' </summary>
        Private Sub MajComplCotisation()
            ' The column goes in first. SQL Server resolves the columns of an existing table when
            ' a procedure or view is altered, so queuing the ALTERs below ahead of this column
            ' would make them fail with an invalid column name.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION",
                                "AvecForfaitCvoBovins", "bit", False, False, "0")

            ' ALTER PROCEDURE replaces the whole definition, so every parameter and column is
            ' repeated here, not just the new one. A column left out would no longer be written by
            ' inserts or updates. The insert column list and the VALUES list must stay in the same
            ' order, entry for entry. @AvecForfaitCvoBovins has no default, so every caller must
            ' now pass it or the call is rejected. @MODE selects the action. 'I' inserts and
            ' returns the new key in @IdComplCotisation through SCOPE_IDENTITY(), which ignores
            ' identity values produced by triggers. 'U' and 'D' take @IdComplCotisation as the key
            ' and change nothing when no row matches. Any other mode value does nothing at all.
            ' DtCreation is set from GETDATE() on insert and left out of the update, so a row
            ' keeps its creation time. The update writes every other column, so a caller changing
            ' one field must pass the current values of all the others, the new flag included.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & Environment.NewLine &
   "       @MODE char(1)," & Environment.NewLine &
   "       @IdComplCotisation int OUTPUT," & Environment.NewLine &
   "       @TypeTiers int," & Environment.NewLine &
   "       @CdAnnee char(2)," & Environment.NewLine &
   "       @CdOrganisme char(5)," & Environment.NewLine &
   "       @CdTypeCotisation int," & Environment.NewLine &
   "       @TypeFacture char(1)," & Environment.NewLine &
   "       @Commentaire varchar(255)," & Environment.NewLine &
   "       @Categorie varchar(4)," & Environment.NewLine &
   "       @AdhNotifElectronique bit," & Environment.NewLine &
   "       @SectCL varchar(3)," & Environment.NewLine &
   "       @DtEditLivreBovin datetime," & Environment.NewLine &
   "       @NbBovins decimal(6,2)," & Environment.NewLine &
   "       @NbPagesLivreBovin tinyint," & Environment.NewLine &
   "       @NbMvtPapier int," & Environment.NewLine &
   "       @NbMvtElectronique int," & Environment.NewLine &
   "       @NbMvtIgnore int," & Environment.NewLine &
   "       @AvecRemise bit," & Environment.NewLine &
   "       @QuantiteRemise decimal(8,2)," & Environment.NewLine &
   "       @AvecRemiseNotifElectronique bit," & Environment.NewLine &
   "       @AvecPartASDA bit," & Environment.NewLine &
   "       @AvecPartGDS bit," & Environment.NewLine &
   "       @AvecPartFDSEA bit," & Environment.NewLine &
   "       @AvecPartEDE bit," & Environment.NewLine &
   "       @AvecPartCaisseSolidarite bit," & Environment.NewLine &
   "       @AvecRemboursementN98 bit," & Environment.NewLine &
   "       @NbTotalN98 decimal(3,0)," & Environment.NewLine &
   "       @NbRemboursementN98 decimal(3,0)," & Environment.NewLine &
   "       @AvecCvoBovins bit," & Environment.NewLine &
   "       @UbeVache decimal(6,2)," & Environment.NewLine &
   "       @UbeAutreBovins decimal(6,2)," & Environment.NewLine &
   "       @AvecForfaitBovins bit," & Environment.NewLine &
   "       @AvecNbBovins bit," & Environment.NewLine &
   "       @AvecForfaitOC bit," & Environment.NewLine &
   "       @AvecForfaitCvoOC bit," & Environment.NewLine &
   "       @AvecCvoOvins bit," & Environment.NewLine &
   "       @AvecCvoCaprins bit," & Environment.NewLine &
   "       @AnneeRecensementOC varchar(4)," & Environment.NewLine &
   "       @OvinsLaitReproducteurs decimal(5,0)," & Environment.NewLine &
   "       @OvinsViandeReproducteurs decimal(5,0)," & Environment.NewLine &
   "       @CaprinsLaitReproducteurs decimal(5,0)," & Environment.NewLine &
   "       @CaprinsViandeReproducteurs decimal(5,0)," & Environment.NewLine &
   "       @OvinsEngraissesAnneePassee decimal(5,0)," & Environment.NewLine &
   "       @CaprinsEngraissesAnneePassee decimal(5,0)," & Environment.NewLine &
   "       @DtValeur datetime," & Environment.NewLine &
   "       @NumDetenteur varchar(12)," & Environment.NewLine &
   "       @ModeNbBovins varchar(4)," & Environment.NewLine &
   "       @AvecAboNotifElec bit," & Environment.NewLine &
   "       @EstAboEstElevageBovin bit," & Environment.NewLine &
   "       @EstAboEstElevageOvin bit," & Environment.NewLine &
   "       @EstAboSiteNeutreBovin bit," & Environment.NewLine &
   "       @EstAboSiteNeutreOvin bit," & Environment.NewLine &
   "       @EstAboFTP bit," & Environment.NewLine &
   "       @AvecAboCPB bit," & Environment.NewLine &
   "       @AvecDocCircOC bit," & Environment.NewLine &
   "       @NbDocCircOC int," & Environment.NewLine &
   "       @CdTransfertDetteAtm int," & Environment.NewLine &
   "       @AvecForfaitElevageBovin bit," & Environment.NewLine &
   "       @AvecForfaitElevageBovinGDS bit," & Environment.NewLine &
   "       @AvecForfaitElevageVolaille bit," & Environment.NewLine &
   "       @AvecCvoVolaille bit," & Environment.NewLine &
   "       @AvecPartCaisseSolidarite2 bit," & Environment.NewLine &
   "       @AvecFactBouclesN10 bit," & Environment.NewLine &
   "       @NbBouclesN10HDX smallint," & Environment.NewLine &
   "       @NbBouclesN10FDX smallint," & Environment.NewLine &
   "       @AvecFactBouclesR2Elec bit," & Environment.NewLine &
   "       @NbBouclesR2HDX smallint," & Environment.NewLine &
   "       @NbBouclesR2FDX smallint," & Environment.NewLine &
   "       @NumeroTiers varchar(16)," & Environment.NewLine &
   "       @CdComplCotisTrfAtm int," & Environment.NewLine &
   "       @CdOrganismePrest char(5)," & Environment.NewLine &
   "       @AvecForfaitCvoBovins bit" & Environment.NewLine &
   "AS" & Environment.NewLine &
   "BEGIN" & Environment.NewLine &
   "     IF (@MODE='I')" & Environment.NewLine &
   "            BEGIN" & Environment.NewLine &
   "            INSERT INTO dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
   "                   (TypeTiers," & Environment.NewLine &
   "                    CdAnnee," & Environment.NewLine &
   "                    CdOrganisme," & Environment.NewLine &
   "                    CdTypeCotisation," & Environment.NewLine &
   "                    TypeFacture," & Environment.NewLine &
   "                    DtCreation," & Environment.NewLine &
   "                    Commentaire," & Environment.NewLine &
   "                    Categorie," & Environment.NewLine &
   "                    AdhNotifElectronique," & Environment.NewLine &
   "                    SectCL," & Environment.NewLine &
   "                    DtEditLivreBovin," & Environment.NewLine &
   "                    NbBovins," & Environment.NewLine &
   "                    NbPagesLivreBovin," & Environment.NewLine &
   "                    NbMvtPapier," & Environment.NewLine &
   "                    NbMvtElectronique," & Environment.NewLine &
   "                    NbMvtIgnore," & Environment.NewLine &
   "                    AvecRemise," & Environment.NewLine &
   "                    QuantiteRemise," & Environment.NewLine &
   "                    AvecRemiseNotifElectronique," & Environment.NewLine &
   "                    AvecPartASDA," & Environment.NewLine &
   "                    AvecPartGDS," & Environment.NewLine &
   "                    AvecPartFDSEA," & Environment.NewLine &
   "                    AvecPartEDE," & Environment.NewLine &
   "                    AvecPartCaisseSolidarite," & Environment.NewLine &
   "                    AvecRemboursementN98," & Environment.NewLine &
   "                    NbTotalN98," & Environment.NewLine &
   "                    NbRemboursementN98," & Environment.NewLine &
   "                    AvecCvoBovins," & Environment.NewLine &
   "                    UbeVache," & Environment.NewLine &
   "                    UbeAutreBovins," & Environment.NewLine &
   "                    AvecForfaitBovins," & Environment.NewLine &
   "                    AvecNbBovins," & Environment.NewLine &
   "                    AvecForfaitOC," & Environment.NewLine &
   "                    AvecForfaitCvoOC," & Environment.NewLine &
   "                    AvecCvoOvins," & Environment.NewLine &
   "                    AvecCvoCaprins," & Environment.NewLine &
   "                    AnneeRecensementOC," & Environment.NewLine &
   "                    OvinsLaitReproducteurs," & Environment.NewLine &
   "                    OvinsViandeReproducteurs," & Environment.NewLine &
   "                    CaprinsLaitReproducteurs," & Environment.NewLine &
   "                    CaprinsViandeReproducteurs," & Environment.NewLine &
   "                    OvinsEngraissesAnneePassee," & Environment.NewLine &
   "                    CaprinsEngraissesAnneePassee," & Environment.NewLine &
   "                    DtValeur," & Environment.NewLine &
   "                    NumDetenteur," & Environment.NewLine &
   "                    ModeNbBovins," & Environment.NewLine &
   "                    AvecAboNotifElec," & Environment.NewLine &
   "                    EstAboEstElevageBovin," & Environment.NewLine &
   "                    EstAboEstElevageOvin," & Environment.NewLine &
   "                    EstAboSiteNeutreBovin," & Environment.NewLine &
   "                    EstAboSiteNeutreOvin," & Environment.NewLine &
   "                    EstAboFTP," & Environment.NewLine &
   "                    AvecAboCPB," & Environment.NewLine &
   "                    AvecDocCircOC," & Environment.NewLine &
   "                    NbDocCircOC," & Environment.NewLine &
   "                    CdTransfertDetteAtm," & Environment.NewLine &
   "                    AvecForfaitElevageBovin," & Environment.NewLine &
   "                    AvecForfaitElevageBovinGDS," & Environment.NewLine &
   "                    AvecForfaitElevageVolaille," & Environment.NewLine &
   "                    AvecCvoVolaille," & Environment.NewLine &
   "                    AvecPartCaisseSolidarite2," & Environment.NewLine &
   "                    AvecFactBouclesN10," & Environment.NewLine &
   "                    NbBouclesN10HDX," & Environment.NewLine &
   "                    NbBouclesN10FDX," & Environment.NewLine &
   "                    AvecFactBouclesR2Elec," & Environment.NewLine &
   "                    NbBouclesR2HDX," & Environment.NewLine &
   "                    NbBouclesR2FDX," & Environment.NewLine &
   "                    NumeroTiers," & Environment.NewLine &
   "                    CdComplCotisTrfAtm," & Environment.NewLine &
   "                    CdOrganismePrest," & Environment.NewLine &
   "                    AvecForfaitCvoBovins)" & Environment.NewLine &
   "            VALUES" & Environment.NewLine &
   "                   (@TypeTiers," & Environment.NewLine &
   "                    @CdAnnee," & Environment.NewLine &
   "                    @CdOrganisme," & Environment.NewLine &
   "                    @CdTypeCotisation," & Environment.NewLine &
   "                    @TypeFacture," & Environment.NewLine &
   "                    GETDATE()," & Environment.NewLine &
   "                    @Commentaire," & Environment.NewLine &
   "                    @Categorie," & Environment.NewLine &
   "                    @AdhNotifElectronique," & Environment.NewLine &
   "                    @SectCL," & Environment.NewLine &
   "                    @DtEditLivreBovin," & Environment.NewLine &
   "                    @NbBovins," & Environment.NewLine &
   "                    @NbPagesLivreBovin," & Environment.NewLine &
   "                    @NbMvtPapier," & Environment.NewLine &
   "                    @NbMvtElectronique," & Environment.NewLine &
   "                    @NbMvtIgnore," & Environment.NewLine &
   "                    @AvecRemise," & Environment.NewLine &
   "                    @QuantiteRemise," & Environment.NewLine &
   "                    @AvecRemiseNotifElectronique," & Environment.NewLine &
   "                    @AvecPartASDA," & Environment.NewLine &
   "                    @AvecPartGDS," & Environment.NewLine &
   "                    @AvecPartFDSEA," & Environment.NewLine &
   "                    @AvecPartEDE," & Environment.NewLine &
   "                    @AvecPartCaisseSolidarite," & Environment.NewLine &
   "                    @AvecRemboursementN98," & Environment.NewLine &
   "                    @NbTotalN98," & Environment.NewLine &
   "                    @NbRemboursementN98," & Environment.NewLine &
   "                    @AvecCvoBovins," & Environment.NewLine &
   "                    @UbeVache," & Environment.NewLine &
   "                    @UbeAutreBovins," & Environment.NewLine &
   "                    @AvecForfaitBovins," & Environment.NewLine &
   "                    @AvecNbBovins," & Environment.NewLine &
   "                    @AvecForfaitOC," & Environment.NewLine &
   "                    @AvecForfaitCvoOC," & Environment.NewLine &
   "                    @AvecCvoOvins," & Environment.NewLine &
   "                    @AvecCvoCaprins," & Environment.NewLine &
   "                    @AnneeRecensementOC," & Environment.NewLine &
   "                    @OvinsLaitReproducteurs," & Environment.NewLine &
   "                    @OvinsViandeReproducteurs," & Environment.NewLine &
   "                    @CaprinsLaitReproducteurs," & Environment.NewLine &
   "                    @CaprinsViandeReproducteurs," & Environment.NewLine &
   "                    @OvinsEngraissesAnneePassee," & Environment.NewLine &
   "                    @CaprinsEngraissesAnneePassee," & Environment.NewLine &
   "                    @DtValeur," & Environment.NewLine &
   "                    @NumDetenteur," & Environment.NewLine &
   "                    @ModeNbBovins," & Environment.NewLine &
   "                    @AvecAboNotifElec," & Environment.NewLine &
   "                    @EstAboEstElevageBovin," & Environment.NewLine &
   "                    @EstAboEstElevageOvin," & Environment.NewLine &
   "                    @EstAboSiteNeutreBovin," & Environment.NewLine &
   "                    @EstAboSiteNeutreOvin," & Environment.NewLine &
   "                    @EstAboFTP," & Environment.NewLine &
   "                    @AvecAboCPB," & Environment.NewLine &
   "                    @AvecDocCircOC," & Environment.NewLine &
   "                    @NbDocCircOC," & Environment.NewLine &
   "                    @CdTransfertDetteAtm," & Environment.NewLine &
   "                    @AvecForfaitElevageBovin," & Environment.NewLine &
   "                    @AvecForfaitElevageBovinGDS," & Environment.NewLine &
   "                    @AvecForfaitElevageVolaille," & Environment.NewLine &
   "                    @AvecCvoVolaille," & Environment.NewLine &
   "                    @AvecPartCaisseSolidarite2," & Environment.NewLine &
   "                    @AvecFactBouclesN10," & Environment.NewLine &
   "                    @NbBouclesN10HDX," & Environment.NewLine &
   "                    @NbBouclesN10FDX," & Environment.NewLine &
   "                    @AvecFactBouclesR2Elec," & Environment.NewLine &
   "                    @NbBouclesR2HDX," & Environment.NewLine &
   "                    @NbBouclesR2FDX," & Environment.NewLine &
   "                    @NumeroTiers," & Environment.NewLine &
   "                    @CdComplCotisTrfAtm," & Environment.NewLine &
   "                    @CdOrganismePrest," & Environment.NewLine &
   "                    @AvecForfaitCvoBovins);" & Environment.NewLine &
   "            SET @IdComplCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
   "            END" & Environment.NewLine &
   Environment.NewLine &
   "     IF (@MODE='U')" & Environment.NewLine &
   "            UPDATE dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
   "            SET TypeTiers=@TypeTiers," & Environment.NewLine &
   "                CdAnnee=@CdAnnee," & Environment.NewLine &
   "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
   "                CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
   "                TypeFacture=@TypeFacture," & Environment.NewLine &
   "                Commentaire=@Commentaire," & Environment.NewLine &
   "                Categorie=@Categorie," & Environment.NewLine &
   "                AdhNotifElectronique=@AdhNotifElectronique," & Environment.NewLine &
   "                SectCL=@SectCL," & Environment.NewLine &
   "                DtEditLivreBovin=@DtEditLivreBovin," & Environment.NewLine &
   "                NbBovins=@NbBovins," & Environment.NewLine &
   "                NbPagesLivreBovin=@NbPagesLivreBovin," & Environment.NewLine &
   "                NbMvtPapier=@NbMvtPapier," & Environment.NewLine &
   "                NbMvtElectronique=@NbMvtElectronique," & Environment.NewLine &
   "                NbMvtIgnore=@NbMvtIgnore," & Environment.NewLine &
   "                AvecRemise=@AvecRemise," & Environment.NewLine &
   "                QuantiteRemise=@QuantiteRemise," & Environment.NewLine &
   "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine &
   "                AvecPartASDA=@AvecPartASDA," & Environment.NewLine &
   "                AvecPartGDS=@AvecPartGDS," & Environment.NewLine &
   "                AvecPartFDSEA=@AvecPartFDSEA," & Environment.NewLine &
   "                AvecPartEDE=@AvecPartEDE," & Environment.NewLine &
   "                AvecPartCaisseSolidarite=@AvecPartCaisseSolidarite," & Environment.NewLine &
   "                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine &
   "                NbTotalN98=@NbTotalN98," & Environment.NewLine &
   "                NbRemboursementN98=@NbRemboursementN98," & Environment.NewLine &
   "                AvecCvoBovins=@AvecCvoBovins," & Environment.NewLine &
   "                UbeVache=@UbeVache," & Environment.NewLine &
   "                UbeAutreBovins=@UbeAutreBovins," & Environment.NewLine &
   "                AvecForfaitBovins=@AvecForfaitBovins," & Environment.NewLine &
   "                AvecNbBovins=@AvecNbBovins," & Environment.NewLine &
   "                AvecForfaitOC=@AvecForfaitOC," & Environment.NewLine &
   "                AvecForfaitCvoOC=@AvecForfaitCvoOC," & Environment.NewLine &
   "                AvecCvoOvins=@AvecCvoOvins," & Environment.NewLine &
   "                AvecCvoCaprins=@AvecCvoCaprins," & Environment.NewLine &
   "                AnneeRecensementOC=@AnneeRecensementOC," & Environment.NewLine &
   "                OvinsLaitReproducteurs=@OvinsLaitReproducteurs," & Environment.NewLine &
   "                OvinsViandeReproducteurs=@OvinsViandeReproducteurs," & Environment.NewLine &
   "                CaprinsLaitReproducteurs=@CaprinsLaitReproducteurs," & Environment.NewLine &
   "                CaprinsViandeReproducteurs=@CaprinsViandeReproducteurs," & Environment.NewLine &
   "                OvinsEngraissesAnneePassee=@OvinsEngraissesAnneePassee," & Environment.NewLine &
   "                CaprinsEngraissesAnneePassee=@CaprinsEngraissesAnneePassee," & Environment.NewLine &
   "                DtValeur=@DtValeur," & Environment.NewLine &
   "                NumDetenteur=@NumDetenteur," & Environment.NewLine &
   "                ModeNbBovins=@ModeNbBovins," & Environment.NewLine &
   "                AvecAboNotifElec=@AvecAboNotifElec," & Environment.NewLine &
   "                EstAboEstElevageBovin=@EstAboEstElevageBovin," & Environment.NewLine &
   "                EstAboEstElevageOvin=@EstAboEstElevageOvin," & Environment.NewLine &
   "                EstAboSiteNeutreBovin=@EstAboSiteNeutreBovin," & Environment.NewLine &
   "                EstAboSiteNeutreOvin=@EstAboSiteNeutreOvin," & Environment.NewLine &
   "                EstAboFTP=@EstAboFTP," & Environment.NewLine &
   "                AvecAboCPB=@AvecAboCPB," & Environment.NewLine &
   "                AvecDocCircOC=@AvecDocCircOC," & Environment.NewLine &
   "                NbDocCircOC=@NbDocCircOC," & Environment.NewLine &
   "                CdTransfertDetteAtm=@CdTransfertDetteAtm," & Environment.NewLine &
   "                AvecForfaitElevageBovin=@AvecForfaitElevageBovin," & Environment.NewLine &
   "                AvecForfaitElevageBovinGDS=@AvecForfaitElevageBovinGDS," & Environment.NewLine &
   "                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille," & Environment.NewLine &
   "                AvecCvoVolaille=@AvecCvoVolaille," & Environment.NewLine &
   "                AvecPartCaisseSolidarite2=@AvecPartCaisseSolidarite2," & Environment.NewLine &
   "                AvecFactBouclesN10=@AvecFactBouclesN10," & Environment.NewLine &
   "                NbBouclesN10HDX=@NbBouclesN10HDX," & Environment.NewLine &
   "                NbBouclesN10FDX=@NbBouclesN10FDX," & Environment.NewLine &
   "                AvecFactBouclesR2Elec=@AvecFactBouclesR2Elec," & Environment.NewLine &
   "                NbBouclesR2HDX=@NbBouclesR2HDX," & Environment.NewLine &
   "                NbBouclesR2FDX=@NbBouclesR2FDX," & Environment.NewLine &
   "                NumeroTiers=@NumeroTiers," & Environment.NewLine &
   "                CdComplCotisTrfAtm=@CdComplCotisTrfAtm," & Environment.NewLine &
   "                CdOrganismePrest=@CdOrganismePrest," & Environment.NewLine &
   "                AvecForfaitCvoBovins=@AvecForfaitCvoBovins" & Environment.NewLine &
   "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine &
   Environment.NewLine &
   "     IF (@MODE='D')" & Environment.NewLine &
   "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
   "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine &
   Environment.NewLine &
   "END")

            ' ALTER VIEW restates the whole select list, and AvecForfaitCvoBovins is added last so
            ' the existing columns keep their positions. WITH SCHEMABINDING requires two-part
            ' names such as dbo.V_FAC_FACTURE. It also blocks dropping or changing the columns
            ' this view reads while the view exists. The INNER JOIN keeps only invoices that have
            ' a complement row. NbMvtTotal counts a NULL movement count as 0.
            ' TauxNotifElectronique is the electronic share of movements and is forced to 0 when
            ' the total is 0, which avoids a divide-by-zero. For example, 3 paper and 1 electronic
            ' give 1 / 4 = 0.250000, because dividing two decimal(5,0) values yields scale 6. Both
            ' counts are converted to decimal(5,0), so a total above 99999 raises an arithmetic
            ' overflow. The poultry rows are grouped before the LEFT JOIN, so each invoice still
            ' yields one row, and an invoice with no poultry rows gets 0 instead of NULL.
            EnqueueWithInfo("ALTER VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
   "WITH SCHEMABINDING" & Environment.NewLine &
   "AS" & Environment.NewLine &
   "  SELECT f.IdFacture," & Environment.NewLine &
   "         f.TypeTiers," & Environment.NewLine &
   "         f.NumeroTiers," & Environment.NewLine &
   "         f.NumDetenteur," & Environment.NewLine &
   "         f.TypeFacture," & Environment.NewLine &
   "         f.Annee," & Environment.NewLine &
   "         f.NumOrdre," & Environment.NewLine &
   "         f.CdOrganisme," & Environment.NewLine &
   "         f.Destinataire1," & Environment.NewLine &
   "         f.Destinataire2," & Environment.NewLine &
   "         f.ComplAdresse," & Environment.NewLine &
   "         f.AdresseVoie," & Environment.NewLine &
   "         f.DistribSpeciale," & Environment.NewLine &
   "         f.CPostal," & Environment.NewLine &
   "         f.Commune," & Environment.NewLine &
   "         f.Pays," & Environment.NewLine &
   "         f.DtCreation," & Environment.NewLine &
   "         f.UserCreation," & Environment.NewLine &
   "         f.OrigineCreation," & Environment.NewLine &
   "         f.DtMiseEnFact," & Environment.NewLine &
   "         f.CdDemandeFact," & Environment.NewLine &
   "         f.DtLimitePaiement," & Environment.NewLine &
   "         f.Annule," & Environment.NewLine &
   "         f.DtValeur," & Environment.NewLine &
   "         f.Statut," & Environment.NewLine &
   "         f.DtAnnulation," & Environment.NewLine &
   "         f.MotifAnnulation," & Environment.NewLine &
   "         f.UserAnnulation," & Environment.NewLine &
   "         f.Observations," & Environment.NewLine &
   "         f.SectCL," & Environment.NewLine &
   "         f.MoisCL," & Environment.NewLine &
   "         f.DtRealisationPrestation," & Environment.NewLine &
   "         f.CdCommande," & Environment.NewLine &
   "         f.CdComplCotisation," & Environment.NewLine &
   "         f.CdPrestation," & Environment.NewLine &
   "         f.CdLotPaiements," & Environment.NewLine &
   "         f.OrdreLotPaiements," & Environment.NewLine &
   "         f.CodePrestation," & Environment.NewLine &
   "         f.CategoriePrestation," & Environment.NewLine &
   "         f.LibPrestation," & Environment.NewLine &
   "         f.LibTypeFacture," & Environment.NewLine &
   "         f.LibOrigineCreation," & Environment.NewLine &
   "         f.LibStatutLong," & Environment.NewLine &
   "         f.LibStatutCourt," & Environment.NewLine &
   "         f.CodeComptabilite," & Environment.NewLine &
   "         f.LibOrganismeNomCourt," & Environment.NewLine &
   "         f.LibOrganismeNomLong," & Environment.NewLine &
   "         f.NbArticles," & Environment.NewLine &
   "         f.BrutHT," & Environment.NewLine &
   "         f.BrutTVA," & Environment.NewLine &
   "         f.BrutTTC," & Environment.NewLine &
   "         f.RemiseHT," & Environment.NewLine &
   "         f.RemiseTVA," & Environment.NewLine &
   "         f.RemiseTTC," & Environment.NewLine &
   "         f.NetHT," & Environment.NewLine &
   "         f.NetTVA," & Environment.NewLine &
   "         f.NetTTC," & Environment.NewLine &
   "         f.NbPaiements," & Environment.NewLine &
   "         f.DerniereDatePaiement," & Environment.NewLine &
   "         f.TotalPaye," & Environment.NewLine &
   "         f.ResteAPayer," & Environment.NewLine &
   "         f.CdBordereauATM," & Environment.NewLine &
   "         f.CdMuseTitre," & Environment.NewLine &
   "         f.AjustementSuiteTitre," & Environment.NewLine &
   "         f.CdComptabilite," & Environment.NewLine &
   "         f.Exercice," & Environment.NewLine &
   "         f.DtTitre," & Environment.NewLine &
   "         f.NumTitre," & Environment.NewLine &
   "         f.TotalTtcTitre," & Environment.NewLine &
   "         f.ResteAPayerTitre," & Environment.NewLine &
   "         f.DtDerniereRelance," & Environment.NewLine &
   "         f.NiveauRelance," & Environment.NewLine &
   "         c.CdTypeCotisation," & Environment.NewLine &
   "         c.Commentaire," & Environment.NewLine &
   "         c.Categorie," & Environment.NewLine &
   "         c.AdhNotifElectronique," & Environment.NewLine &
   "         c.DtEditLivreBovin," & Environment.NewLine &
   "         c.NbBovins," & Environment.NewLine &
   "         c.NbPagesLivreBovin," & Environment.NewLine &
   "         c.NbMvtPapier," & Environment.NewLine &
   "         c.NbMvtElectronique," & Environment.NewLine &
   "         c.NbMvtIgnore," & Environment.NewLine &
   "         (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)) AS NbMvtTotal," & Environment.NewLine &
   "         (CASE (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0))" & Environment.NewLine &
   "          WHEN 0" & Environment.NewLine &
   "          THEN 0" & Environment.NewLine &
   "          ELSE CONVERT(decimal(5,0),ISNULL(c.NbMvtElectronique,0)) / CONVERT(decimal(5,0),(ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)))" & Environment.NewLine &
   "          END) AS TauxNotifElectronique," & Environment.NewLine &
   "         c.AvecRemise," & Environment.NewLine &
   "         c.QuantiteRemise," & Environment.NewLine &
   "         c.AvecRemiseNotifElectronique," & Environment.NewLine &
   "         c.AvecPartASDA," & Environment.NewLine &
   "         c.AvecPartGDS," & Environment.NewLine &
   "         c.AvecPartFDSEA," & Environment.NewLine &
   "         c.AvecPartEDE," & Environment.NewLine &
   "         c.AvecPartCaisseSolidarite," & Environment.NewLine &
   "         c.AvecRemboursementN98," & Environment.NewLine &
   "         c.NbTotalN98," & Environment.NewLine &
   "         c.NbRemboursementN98," & Environment.NewLine &
   "         c.AvecCvoBovins," & Environment.NewLine &
   "         c.UbeVache," & Environment.NewLine &
   "         c.UbeAutreBovins," & Environment.NewLine &
   "         c.AvecForfaitBovins," & Environment.NewLine &
   "         c.AvecNbBovins," & Environment.NewLine &
   "         c.AvecForfaitOC," & Environment.NewLine &
   "         c.AvecForfaitCvoOC," & Environment.NewLine &
   "         c.AvecCvoOvins," & Environment.NewLine &
   "         c.AvecCvoCaprins," & Environment.NewLine &
   "         c.AnneeRecensementOC," & Environment.NewLine &
   "         c.OvinsLaitReproducteurs," & Environment.NewLine &
   "         c.OvinsViandeReproducteurs," & Environment.NewLine &
   "         c.CaprinsLaitReproducteurs," & Environment.NewLine &
   "         c.CaprinsViandeReproducteurs," & Environment.NewLine &
   "         c.OvinsEngraissesAnneePassee," & Environment.NewLine &
   "         c.CaprinsEngraissesAnneePassee," & Environment.NewLine &
   "         c.ModeNbBovins," & Environment.NewLine &
   "         c.AvecAboNotifElec," & Environment.NewLine &
   "         c.EstAboEstElevageBovin," & Environment.NewLine &
   "         c.EstAboEstElevageOvin," & Environment.NewLine &
   "         c.EstAboSiteNeutreBovin," & Environment.NewLine &
   "         c.EstAboSiteNeutreOvin," & Environment.NewLine &
   "         c.EstAboFTP," & Environment.NewLine &
   "         c.AvecAboCPB," & Environment.NewLine &
   "         c.AvecDocCircOC," & Environment.NewLine &
   "         c.NbDocCircOC," & Environment.NewLine &
   "         c.CdTransfertDetteAtm," & Environment.NewLine &
   "         c.AvecForfaitElevageBovin," & Environment.NewLine &
   "         c.AvecForfaitElevageBovinGDS," & Environment.NewLine &
   "         c.AvecForfaitElevageVolaille," & Environment.NewLine &
   "         c.AvecCvoVolaille," & Environment.NewLine &
   "         c.AvecPartCaisseSolidarite2," & Environment.NewLine &
   "         c.AvecFactBouclesN10," & Environment.NewLine &
   "         c.NbBouclesN10HDX," & Environment.NewLine &
   "         c.NbBouclesN10FDX," & Environment.NewLine &
   "         c.AvecFactBouclesR2Elec," & Environment.NewLine &
   "         c.NbBouclesR2HDX," & Environment.NewLine &
   "         c.NbBouclesR2FDX," & Environment.NewLine &
   "         ISNULL(vol.NbElements, 0) AS NbElementsVolaille," & Environment.NewLine &
   "         c.CdComplCotisTrfAtm," & Environment.NewLine &
   "         c.CdOrganismePrest," & Environment.NewLine &
   "         c.AvecForfaitCvoBovins" & Environment.NewLine &
   "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
   "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
   "  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & Environment.NewLine &
   "             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
   "             GROUP BY CdComplCotisation) vol" & Environment.NewLine &
   "  ON vol.CdComplCotisation = c.IdComplCotisation;")
        End Sub

        ''' <summary>
        ''' Adds the flat-rate cattle block to FAC_BILAN_CVO. It carries the block through
        ''' Action_FAC_BILAN_CVO and through the five views that split the table by the link key
        ''' each row carries.
        ''' </summary>
        Private Sub MajBilanCvo()
            ' These types match the other species blocks in the procedure below: decimal(8,2) for
            ' UBE, up to 999999.99; decimal(10,2) for HT, TVA and TTC, up to 99999999.99; and int
            ' for the piece count. Keep the columns and parameters aligned, or stored values get
            ' rounded or overflow. All five columns must exist before the procedure and views
            ' below are altered.
            EnqueueCreateColumn("dbo", "FAC_BILAN_CVO",
                                "ForfaitBovinUbe", "decimal(8, 2)", False, False, "0")
            ' This uses the same argument pattern as ForfaitBovinUbe above, with only the name and
            ' the type changed, so all five flat-rate columns are created with the same settings.
            ' Values reach this column through the decimal(10,2) parameter of
            ' Action_FAC_BILAN_CVO. An amount with more than two decimal places is rounded on
            ' conversion, so 10.005 is stored as 10.01. An amount of 100000000.00 or more cannot
            ' be converted and the call fails with an arithmetic overflow.
            EnqueueCreateColumn("dbo", "FAC_BILAN_CVO",
                                "ForfaitBovinHT", "decimal(10, 2)", False, False, "0")
            ' Nothing in the queued procedure or views derives the TVA amount from the HT amount.
            ' The procedure stores whatever @ForfaitBovinTVA the caller passes, exactly as it does
            ' for the TVA amounts of the other blocks. The caller is therefore responsible for
            ' computing it and rounding it to two decimal places before the call. The same
            ' decimal(10,2) range applies as for HT.
            EnqueueCreateColumn("dbo", "FAC_BILAN_CVO",
                                "ForfaitBovinTVA", "decimal(10, 2)", False, False, "0")
            ' Like HT and TVA, TTC is stored as passed, so the rule TTC = HT + TVA holds only if
            ' the caller computed it that way. For example, HT 100.00 and TVA 20.00 call for TTC
            ' 120.00. Because all three share decimal(10,2), a TTC summed from HT and TVA values
            ' that are each near the upper limit can exceed that limit. In that case the call
            ' fails with an arithmetic overflow even though each part fits.
            EnqueueCreateColumn("dbo", "FAC_BILAN_CVO",
                                "ForfaitBovinTTC", "decimal(10, 2)", False, False, "0")
            ' This is the last of the five columns, and the procedure parameters and the view
            ' select lists name the block in this same order: Ube, HT, TVA, TTC, NbPieces. The
            ' count is int, as in the other blocks, so it holds whole numbers up to 2147483647. A
            ' decimal value passed for @ForfaitBovinNbPieces is converted to int with its fraction
            ' dropped, so 3.9 is stored as 3. Only after this call do all the columns exist that
            ' the procedure and the schema-bound views below refer to.
            EnqueueCreateColumn("dbo", "FAC_BILAN_CVO",
                                "ForfaitBovinNbPieces", "int", False, False, "0")

            ' Follows the same pattern as Action_FAC_COMPL_COTISATION. The definition is restated
            ' in full, and the five new parameters are appended last without defaults, so every
            ' caller must pass them. The insert and VALUES lists are kept in matching order.
            ' @IdBilanCvo is an output only for 'I' and serves as the key for 'U' and 'D'. Any
            ' other mode does nothing. The update overwrites every column, so a caller must pass
            ' the current value of each field it does not mean to change, the five flat-rate
            ' fields included.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_BILAN_CVO" & Environment.NewLine &
   "       @MODE char(1)," & Environment.NewLine &
   "       @IdBilanCvo int OUTPUT," & Environment.NewLine &
   "       @CdFacture int," & Environment.NewLine &
   "       @CdBordereau int," & Environment.NewLine &
   "       @CdBordereauATM int," & Environment.NewLine &
   "       @CdBordereauATMDetail int," & Environment.NewLine &
   "       @CdTransfertDetteAtm int," & Environment.NewLine &
   "       @CdComplCotisation int," & Environment.NewLine &
   "       @BovinUbe decimal(8, 2)," & Environment.NewLine &
   "       @BovinHT decimal(10, 2)," & Environment.NewLine &
   "       @BovinTVA decimal(10, 2)," & Environment.NewLine &
   "       @BovinTTC decimal(10, 2)," & Environment.NewLine &
   "       @BovinNbPieces int," & Environment.NewLine &
   "       @OvinUbe decimal(8, 2)," & Environment.NewLine &
   "       @OvinHT decimal(10, 2)," & Environment.NewLine &
   "       @OvinTVA decimal(10, 2)," & Environment.NewLine &
   "       @OvinTTC decimal(10, 2)," & Environment.NewLine &
   "       @OvinNbPieces int," & Environment.NewLine &
   "       @CaprinUbe decimal(8, 2)," & Environment.NewLine &
   "       @CaprinHT decimal(10, 2)," & Environment.NewLine &
   "       @CaprinTVA decimal(10, 2)," & Environment.NewLine &
   "       @CaprinTTC decimal(10, 2)," & Environment.NewLine &
   "       @CaprinNbPieces int," & Environment.NewLine &
   "       @ForfaitOCUbe decimal(8, 2)," & Environment.NewLine &
   "       @ForfaitOCHT decimal(10, 2)," & Environment.NewLine &
   "       @ForfaitOCTVA decimal(10, 2)," & Environment.NewLine &
   "       @ForfaitOCTTC decimal(10, 2)," & Environment.NewLine &
   "       @ForfaitOCNbPieces int," & Environment.NewLine &
   "       @OvinCaprinUbe decimal(8, 2)," & Environment.NewLine &
   "       @OvinCaprinHT decimal(10, 2)," & Environment.NewLine &
   "       @OvinCaprinTVA decimal(10, 2)," & Environment.NewLine &
   "       @OvinCaprinTTC decimal(10, 2)," & Environment.NewLine &
   "       @OvinCaprinNbPieces int," & Environment.NewLine &
   "       @EquinUbe decimal(8, 2)," & Environment.NewLine &
   "       @EquinHT decimal(10, 2)," & Environment.NewLine &
   "       @EquinTVA decimal(10, 2)," & Environment.NewLine &
   "       @EquinTTC decimal(10, 2)," & Environment.NewLine &
   "       @EquinNbPieces int," & Environment.NewLine &
   "       @VolailleUbe decimal(8, 2)," & Environment.NewLine &
   "       @VolailleHT decimal(10, 2)," & Environment.NewLine &
   "       @VolailleTVA decimal(10, 2)," & Environment.NewLine &
   "       @VolailleTTC decimal(10, 2)," & Environment.NewLine &
   "       @VolailleNbPieces int," & Environment.NewLine &
   "       @ForfaitBovinUbe decimal(8, 2)," & Environment.NewLine &
   "       @ForfaitBovinHT decimal(10, 2)," & Environment.NewLine &
   "       @ForfaitBovinTVA decimal(10, 2)," & Environment.NewLine &
   "       @ForfaitBovinTTC decimal(10, 2)," & Environment.NewLine &
   "       @ForfaitBovinNbPieces int" & Environment.NewLine &
   "AS" & Environment.NewLine &
   "BEGIN" & Environment.NewLine &
   "     IF (@MODE='I')" & Environment.NewLine &
   "            BEGIN" & Environment.NewLine &
   "            INSERT INTO dbo.FAC_BILAN_CVO" & Environment.NewLine &
   "                   (CdFacture," & Environment.NewLine &
   "                    CdBordereau," & Environment.NewLine &
   "                    CdBordereauATM," & Environment.NewLine &
   "                    CdBordereauATMDetail," & Environment.NewLine &
   "                    CdTransfertDetteAtm," & Environment.NewLine &
   "                    CdComplCotisation," & Environment.NewLine &
   "                    BovinUbe," & Environment.NewLine &
   "                    BovinHT," & Environment.NewLine &
   "                    BovinTVA," & Environment.NewLine &
   "                    BovinTTC," & Environment.NewLine &
   "                    BovinNbPieces," & Environment.NewLine &
   "                    OvinUbe," & Environment.NewLine &
   "                    OvinHT," & Environment.NewLine &
   "                    OvinTVA," & Environment.NewLine &
   "                    OvinTTC," & Environment.NewLine &
   "                    OvinNbPieces," & Environment.NewLine &
   "                    CaprinUbe," & Environment.NewLine &
   "                    CaprinHT," & Environment.NewLine &
   "                    CaprinTVA," & Environment.NewLine &
   "                    CaprinTTC," & Environment.NewLine &
   "                    CaprinNbPieces," & Environment.NewLine &
   "                    ForfaitOCUbe," & Environment.NewLine &
   "                    ForfaitOCHT," & Environment.NewLine &
   "                    ForfaitOCTVA," & Environment.NewLine &
   "                    ForfaitOCTTC," & Environment.NewLine &
   "                    ForfaitOCNbPieces," & Environment.NewLine &
   "                    OvinCaprinUbe," & Environment.NewLine &
   "                    OvinCaprinHT," & Environment.NewLine &
   "                    OvinCaprinTVA," & Environment.NewLine &
   "                    OvinCaprinTTC," & Environment.NewLine &
   "                    OvinCaprinNbPieces," & Environment.NewLine &
   "                    EquinUbe," & Environment.NewLine &
   "                    EquinHT," & Environment.NewLine &
   "                    EquinTVA," & Environment.NewLine &
   "                    EquinTTC," & Environment.NewLine &
   "                    EquinNbPieces," & Environment.NewLine &
   "                    VolailleUbe," & Environment.NewLine &
   "                    VolailleHT," & Environment.NewLine &
   "                    VolailleTVA," & Environment.NewLine &
   "                    VolailleTTC," & Environment.NewLine &
   "                    VolailleNbPieces," & Environment.NewLine &
   "                    ForfaitBovinUbe," & Environment.NewLine &
   "                    ForfaitBovinHT," & Environment.NewLine &
   "                    ForfaitBovinTVA," & Environment.NewLine &
   "                    ForfaitBovinTTC," & Environment.NewLine &
   "                    ForfaitBovinNbPieces)" & Environment.NewLine &
   "            VALUES" & Environment.NewLine &
   "                   (@CdFacture," & Environment.NewLine &
   "                    @CdBordereau," & Environment.NewLine &
   "                    @CdBordereauATM," & Environment.NewLine &
   "                    @CdBordereauATMDetail," & Environment.NewLine &
   "                    @CdTransfertDetteAtm," & Environment.NewLine &
   "                    @CdComplCotisation," & Environment.NewLine &
   "                    @BovinUbe," & Environment.NewLine &
   "                    @BovinHT," & Environment.NewLine &
   "                    @BovinTVA," & Environment.NewLine &
   "                    @BovinTTC," & Environment.NewLine &
   "                    @BovinNbPieces," & Environment.NewLine &
   "                    @OvinUbe," & Environment.NewLine &
   "                    @OvinHT," & Environment.NewLine &
   "                    @OvinTVA," & Environment.NewLine &
   "                    @OvinTTC," & Environment.NewLine &
   "                    @OvinNbPieces," & Environment.NewLine &
   "                    @CaprinUbe," & Environment.NewLine &
   "                    @CaprinHT," & Environment.NewLine &
   "                    @CaprinTVA," & Environment.NewLine &
   "                    @CaprinTTC," & Environment.NewLine &
   "                    @CaprinNbPieces," & Environment.NewLine &
   "                    @ForfaitOCUbe," & Environment.NewLine &
   "                    @ForfaitOCHT," & Environment.NewLine &
   "                    @ForfaitOCTVA," & Environment.NewLine &
   "                    @ForfaitOCTTC," & Environment.NewLine &
   "                    @ForfaitOCNbPieces," & Environment.NewLine &
   "                    @OvinCaprinUbe," & Environment.NewLine &
   "                    @OvinCaprinHT," & Environment.NewLine &
   "                    @OvinCaprinTVA," & Environment.NewLine &
   "                    @OvinCaprinTTC," & Environment.NewLine &
   "                    @OvinCaprinNbPieces," & Environment.NewLine &
   "                    @EquinUbe," & Environment.NewLine &
   "                    @EquinHT," & Environment.NewLine &
   "                    @EquinTVA," & Environment.NewLine &
   "                    @EquinTTC," & Environment.NewLine &
   "                    @EquinNbPieces," & Environment.NewLine &
   "                    @VolailleUbe," & Environment.NewLine &
   "                    @VolailleHT," & Environment.NewLine &
   "                    @VolailleTVA," & Environment.NewLine &
   "                    @VolailleTTC," & Environment.NewLine &
   "                    @VolailleNbPieces," & Environment.NewLine &
   "                    @ForfaitBovinUbe," & Environment.NewLine &
   "                    @ForfaitBovinHT," & Environment.NewLine &
   "                    @ForfaitBovinTVA," & Environment.NewLine &
   "                    @ForfaitBovinTTC," & Environment.NewLine &
   "                    @ForfaitBovinNbPieces);" & Environment.NewLine &
   "            SET @IdBilanCvo = SCOPE_IDENTITY();" & Environment.NewLine &
   "            END" & Environment.NewLine &
   Environment.NewLine &
   "     IF (@MODE='U')" & Environment.NewLine &
   "            UPDATE dbo.FAC_BILAN_CVO" & Environment.NewLine &
   "            SET CdFacture=@CdFacture," & Environment.NewLine &
   "                CdBordereau=@CdBordereau," & Environment.NewLine &
   "                CdBordereauATM=@CdBordereauATM," & Environment.NewLine &
   "                CdBordereauATMDetail=@CdBordereauATMDetail," & Environment.NewLine &
   "                CdTransfertDetteAtm=@CdTransfertDetteAtm," & Environment.NewLine &
   "                CdComplCotisation=@CdComplCotisation," & Environment.NewLine &
   "                BovinUbe=@BovinUbe," & Environment.NewLine &
   "                BovinHT=@BovinHT," & Environment.NewLine &
   "                BovinTVA=@BovinTVA," & Environment.NewLine &
   "                BovinTTC=@BovinTTC," & Environment.NewLine &
   "                BovinNbPieces=@BovinNbPieces," & Environment.NewLine &
   "                OvinUbe=@OvinUbe," & Environment.NewLine &
   "                OvinHT=@OvinHT," & Environment.NewLine &
   "                OvinTVA=@OvinTVA," & Environment.NewLine &
   "                OvinTTC=@OvinTTC," & Environment.NewLine &
   "                OvinNbPieces=@OvinNbPieces," & Environment.NewLine &
   "                CaprinUbe=@CaprinUbe," & Environment.NewLine &
   "                CaprinHT=@CaprinHT," & Environment.NewLine &
   "                CaprinTVA=@CaprinTVA," & Environment.NewLine &
   "                CaprinTTC=@CaprinTTC," & Environment.NewLine &
   "                CaprinNbPieces=@CaprinNbPieces," & Environment.NewLine &
   "                ForfaitOCUbe=@ForfaitOCUbe," & Environment.NewLine &
   "                ForfaitOCHT=@ForfaitOCHT," & Environment.NewLine &
   "                ForfaitOCTVA=@ForfaitOCTVA," & Environment.NewLine &
   "                ForfaitOCTTC=@ForfaitOCTTC," & Environment.NewLine &
   "                ForfaitOCNbPieces=@ForfaitOCNbPieces," & Environment.NewLine &
   "                OvinCaprinUbe=@OvinCaprinUbe," & Environment.NewLine &
   "                OvinCaprinHT=@OvinCaprinHT," & Environment.NewLine &
   "                OvinCaprinTVA=@OvinCaprinTVA," & Environment.NewLine &
   "                OvinCaprinTTC=@OvinCaprinTTC," & Environment.NewLine &
   "                OvinCaprinNbPieces=@OvinCaprinNbPieces," & Environment.NewLine &
   "                EquinUbe=@EquinUbe," & Environment.NewLine &
   "                EquinHT=@EquinHT," & Environment.NewLine &
   "                EquinTVA=@EquinTVA," & Environment.NewLine &
   "                EquinTTC=@EquinTTC," & Environment.NewLine &
   "                EquinNbPieces=@EquinNbPieces," & Environment.NewLine &
   "                VolailleUbe=@VolailleUbe," & Environment.NewLine &
   "                VolailleHT=@VolailleHT," & Environment.NewLine &
   "                VolailleTVA=@VolailleTVA," & Environment.NewLine &
   "                VolailleTTC=@VolailleTTC," & Environment.NewLine &
   "                VolailleNbPieces=@VolailleNbPieces," & Environment.NewLine &
   "                ForfaitBovinUbe=@ForfaitBovinUbe," & Environment.NewLine &
   "                ForfaitBovinHT=@ForfaitBovinHT," & Environment.NewLine &
   "                ForfaitBovinTVA=@ForfaitBovinTVA," & Environment.NewLine &
   "                ForfaitBovinTTC=@ForfaitBovinTTC," & Environment.NewLine &
   "                ForfaitBovinNbPieces=@ForfaitBovinNbPieces" & Environment.NewLine &
   "            WHERE IdBilanCvo=@IdBilanCvo;" & Environment.NewLine &
   Environment.NewLine &
   "     IF (@MODE='D')" & Environment.NewLine &
   "            DELETE FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
   "            WHERE IdBilanCvo = @IdBilanCvo;" & Environment.NewLine &
   Environment.NewLine &
   "END")

            ' Each of the five views below exposes the rows that carry one link key, here
            ' CdBordereau, and skips rows where that key is NULL. A row with several keys set
            ' appears in every matching view. Their select lists are identical apart from the key
            ' column, so a change to one belongs in all five. The flat-rate block sits right after
            ' the per-head cattle block instead of last as in the table, so readers of these views
            ' should bind by column name. Adding the columns to the table does not require
            ' dropping the schema-bound view, but the new columns appear here only because the
            ' list is restated.
            EnqueueWithInfo("ALTER VIEW dbo.V_FAC_BILAN_CVO_Bordereau" & Environment.NewLine &
   "WITH SCHEMABINDING" & Environment.NewLine &
   "AS" & Environment.NewLine &
   "  SELECT IdBilanCvo," & Environment.NewLine &
   "         CdBordereau," & Environment.NewLine &
   "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
   "         ForfaitBovinUbe, ForfaitBovinHT, ForfaitBovinTVA, ForfaitBovinTTC, ForfaitBovinNbPieces," & Environment.NewLine &
   "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
   "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
   "         ForfaitOCUbe, ForfaitOCHT, ForfaitOCTVA, ForfaitOCTTC, ForfaitOCNbPieces," & Environment.NewLine &
   "         OvinCaprinUbe, OvinCaprinHT, OvinCaprinTVA, OvinCaprinTTC, OvinCaprinNbPieces," & Environment.NewLine &
   "         EquinUbe, EquinHT, EquinTVA, EquinTTC, EquinNbPieces," & Environment.NewLine &
   "         VolailleUbe, VolailleHT, VolailleTVA, VolailleTTC, VolailleNbPieces" & Environment.NewLine &
   "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
   "  WHERE CdBordereau IS NOT NULL;")

            ' Same select list as the CdBordereau view, limited to rows where CdTransfertDetteAtm
            ' is set.
            EnqueueWithInfo("ALTER VIEW dbo.V_FAC_BILAN_CVO_TransfertDetteAtm" & Environment.NewLine &
   "WITH SCHEMABINDING" & Environment.NewLine &
   "AS" & Environment.NewLine &
   "  SELECT IdBilanCvo," & Environment.NewLine &
   "         CdTransfertDetteAtm," & Environment.NewLine &
   "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
   "         ForfaitBovinUbe, ForfaitBovinHT, ForfaitBovinTVA, ForfaitBovinTTC, ForfaitBovinNbPieces," & Environment.NewLine &
   "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
   "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
   "         ForfaitOCUbe, ForfaitOCHT, ForfaitOCTVA, ForfaitOCTTC, ForfaitOCNbPieces," & Environment.NewLine &
   "         OvinCaprinUbe, OvinCaprinHT, OvinCaprinTVA, OvinCaprinTTC, OvinCaprinNbPieces," & Environment.NewLine &
   "         EquinUbe, EquinHT, EquinTVA, EquinTTC, EquinNbPieces," & Environment.NewLine &
   "         VolailleUbe, VolailleHT, VolailleTVA, VolailleTTC, VolailleNbPieces" & Environment.NewLine &
   "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
   "  WHERE CdTransfertDetteAtm IS NOT NULL;")

            ' Same select list as the CdBordereau view, limited to rows where CdBordereauATM is
            ' set.
            EnqueueWithInfo("ALTER VIEW dbo.V_FAC_BILAN_CVO_BordereauATM" & Environment.NewLine &
   "WITH SCHEMABINDING" & Environment.NewLine &
   "AS" & Environment.NewLine &
   "  SELECT IdBilanCvo," & Environment.NewLine &
   "         CdBordereauATM," & Environment.NewLine &
   "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
   "         ForfaitBovinUbe, ForfaitBovinHT, ForfaitBovinTVA, ForfaitBovinTTC, ForfaitBovinNbPieces," & Environment.NewLine &
   "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
   "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
   "         ForfaitOCUbe, ForfaitOCHT, ForfaitOCTVA, ForfaitOCTTC, ForfaitOCNbPieces," & Environment.NewLine &
   "         OvinCaprinUbe, OvinCaprinHT, OvinCaprinTVA, OvinCaprinTTC, OvinCaprinNbPieces," & Environment.NewLine &
   "         EquinUbe, EquinHT, EquinTVA, EquinTTC, EquinNbPieces," & Environment.NewLine &
   "         VolailleUbe, VolailleHT, VolailleTVA, VolailleTTC, VolailleNbPieces" & Environment.NewLine &
   "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
   "  WHERE CdBordereauATM IS NOT NULL;")

            ' Same select list as the CdBordereau view, limited to rows where CdBordereauATMDetail
            ' is set.
            EnqueueWithInfo("ALTER VIEW dbo.V_FAC_BILAN_CVO_BordereauATMDetail" & Environment.NewLine &
   "WITH SCHEMABINDING" & Environment.NewLine &
   "AS" & Environment.NewLine &
   "  SELECT IdBilanCvo," & Environment.NewLine &
   "         CdBordereauATMDetail," & Environment.NewLine &
   "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
   "         ForfaitBovinUbe, ForfaitBovinHT, ForfaitBovinTVA, ForfaitBovinTTC, ForfaitBovinNbPieces," & Environment.NewLine &
   "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
   "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
   "         ForfaitOCUbe, ForfaitOCHT, ForfaitOCTVA, ForfaitOCTTC, ForfaitOCNbPieces," & Environment.NewLine &
   "         OvinCaprinUbe, OvinCaprinHT, OvinCaprinTVA, OvinCaprinTTC, OvinCaprinNbPieces," & Environment.NewLine &
   "         EquinUbe, EquinHT, EquinTVA, EquinTTC, EquinNbPieces," & Environment.NewLine &
   "         VolailleUbe, VolailleHT, VolailleTVA, VolailleTTC, VolailleNbPieces" & Environment.NewLine &
   "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
   "  WHERE CdBordereauATMDetail IS NOT NULL;")

            ' Same select list as the CdBordereau view, limited to rows where CdComplCotisation is
            ' set.
            EnqueueWithInfo("ALTER VIEW dbo.V_FAC_BILAN_CVO_ComplementCotisation" & Environment.NewLine &
   "WITH SCHEMABINDING" & Environment.NewLine &
   "AS" & Environment.NewLine &
   "  SELECT IdBilanCvo," & Environment.NewLine &
   "         CdComplCotisation," & Environment.NewLine &
   "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
   "         ForfaitBovinUbe, ForfaitBovinHT, ForfaitBovinTVA, ForfaitBovinTTC, ForfaitBovinNbPieces," & Environment.NewLine &
   "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
   "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
   "         ForfaitOCUbe, ForfaitOCHT, ForfaitOCTVA, ForfaitOCTTC, ForfaitOCNbPieces," & Environment.NewLine &
   "         OvinCaprinUbe, OvinCaprinHT, OvinCaprinTVA, OvinCaprinTTC, OvinCaprinNbPieces," & Environment.NewLine &
   "         EquinUbe, EquinHT, EquinTVA, EquinTTC, EquinNbPieces," & Environment.NewLine &
   "         VolailleUbe, VolailleHT, VolailleTVA, VolailleTTC, VolailleNbPieces" & Environment.NewLine &
   "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
   "  WHERE CdComplCotisation IS NOT NULL;")

            ' Same select list as the CdBordereau view, limited to rows where CdFacture is set.
            EnqueueWithInfo("ALTER VIEW dbo.V_FAC_BILAN_CVO_Facture" & Environment.NewLine &
   "WITH SCHEMABINDING" & Environment.NewLine &
   "AS" & Environment.NewLine &
   "  SELECT IdBilanCvo," & Environment.NewLine &
   "         CdFacture," & Environment.NewLine &
   "         BovinUbe, BovinHT, BovinTVA, BovinTTC, BovinNbPieces," & Environment.NewLine &
   "         ForfaitBovinUbe, ForfaitBovinHT, ForfaitBovinTVA, ForfaitBovinTTC, ForfaitBovinNbPieces," & Environment.NewLine &
   "         OvinUbe, OvinHT, OvinTVA, OvinTTC, OvinNbPieces," & Environment.NewLine &
   "         CaprinUbe, CaprinHT, CaprinTVA, CaprinTTC, CaprinNbPieces," & Environment.NewLine &
   "         ForfaitOCUbe, ForfaitOCHT, ForfaitOCTVA, ForfaitOCTTC, ForfaitOCNbPieces," & Environment.NewLine &
   "         OvinCaprinUbe, OvinCaprinHT, OvinCaprinTVA, OvinCaprinTTC, OvinCaprinNbPieces," & Environment.NewLine &
   "         EquinUbe, EquinHT, EquinTVA, EquinTTC, EquinNbPieces," & Environment.NewLine &
   "         VolailleUbe, VolailleHT, VolailleTVA, VolailleTTC, VolailleNbPieces" & Environment.NewLine &
   "  FROM dbo.FAC_BILAN_CVO" & Environment.NewLine &
   "  WHERE CdFacture IS NOT NULL;")
        End Sub

        ''' <summary>
        ''' Adds two reference entries to REF_DIVERS, each in a different CodeRef group. The plain
        ''' INSERTs carry no existence check, so running this step twice would add the rows again
        ''' unless a key on REF_DIVERS rejects them.
        ''' </summary>
        Private Sub MajTbRef()
            ' Ordre 7 places this entry among the other values of the RFARTS group.
            Enqueue(
"INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('RFARTS', 'CVBF', 'C.V.O Forfait Bovins', 7);"
            )
            ' Ordre is left NULL for this entry, unlike the RFARTS row above.
            Enqueue(
"INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE', 'FIBF', 'C.V.O Bovins - Forfait', NULL);"
            )
        End Sub

        ''' <summary>
        ''' Restates the contribution type lookup, filtered on campaign, organisation, species and
        ''' CdOrganismePrest.
        ''' </summary>
        Private Sub MajTypeCotisation()
            ' @CdOrganisme and @Espece are compared with LIKE, so a caller may pass a pattern such
            ' as '%' to match every value. @CdCampagne and @CdOrganismePrest need an exact match.
            ' Passing NULL for any of the four returns no rows, because a comparison with NULL is
            ' never true under the default ANSI_NULLS setting. SELECT * makes the result follow
            ' the table's current columns, so adding a column to FAC_TYPE_COTISATION changes the
            ' shape this procedure returns.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_TYPE_COTISATION_CampagneEspeceOrganismePrest" & Environment.NewLine &
   "       @CdCampagne char(2)," & Environment.NewLine &
   "       @CdOrganisme varchar(5)," & Environment.NewLine &
   "       @Espece varchar(2)," & Environment.NewLine &
   "       @CdOrganismePrest char(5)" & Environment.NewLine &
   "AS" & Environment.NewLine &
   "BEGIN" & Environment.NewLine &
   "     SELECT *" & Environment.NewLine &
   "     FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
   "     WHERE ((CdCampagne=@CdCampagne) AND (CdOrganisme like @CdOrganisme) AND (Espece like @Espece) AND (CdOrganismePrest=@CdOrganismePrest));" & Environment.NewLine &
   "END")
        End Sub
    End Class
End Namespace
