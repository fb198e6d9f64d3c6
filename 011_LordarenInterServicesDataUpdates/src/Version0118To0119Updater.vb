Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Schema upgrade that moves the InterServices database from version 118 to 119. It adds three bit
''' flags to FAC_COMPL_COTISATION and alters Action_FAC_COMPL_COTISATION so that it reads and writes
''' them. It also adds three COMODE entries to REF_DIVERS, one for each new flag. All commands are
''' queued in FillSqlCommands, and the order in which they are queued matters. The notes on each
''' call explain why.
''' </summary>
Friend NotInheritable Class Version0118To0119Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' Takes no arguments. The source and target versions are fixed here rather than supplied by
    ''' the caller.
    ''' </summary>
    Public Sub New()
        ' 118 and 119 match the class name. 119 is also the starting number that
        ' Version0119To0120Updater passes, so the two steps line up end to start. Keep them in
        ' step if either number is changed.
        MyBase.New(InterServicesDataWorker.NewInstance(),
                   New InterServicesDataChecker(),
                   118, 119)
    End Sub

    ''' <summary>
    ''' Queues the three column creations first, then the procedure that names those columns, then
    ''' the reference rows. The reference rows depend on neither of the other two. Moving the
    ''' procedure ahead of the columns would break it, as noted on the first column.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        ' The three columns must be queued before the ALTER PROCEDURE below, because its INSERT
        ' and UPDATE name them. SQL Server defers name resolution only for missing tables. A
        ' missing column in an existing table is rejected when the procedure is altered, so the
        ' procedure text would fail if it ran first. All three columns get the same type and the
        ' same trailing arguments, including the "0" literal, so they are declared identically.
        ' Keep them aligned if one of them changes.
        MyBase.EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecPartAsdaVerte", "bit", True, False, "0")
        ' Pairs with the @AvecPartAsdaJaune parameter and with the REF_DIVERS row 'SQAJ', whose
        ' label names the <Jaune> case.
        MyBase.EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecPartAsdaJaune", "bit", True, False, "0")
        ' The combined case has its own column and is not derived from the other two. The
        ' procedure stores all three flags as passed, and nothing here keeps them consistent with
        ' each other. Pairs with @AvecPartAsdaVerteJaune and with the 'SQAX' row.
        MyBase.EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecPartAsdaVerteJaune", "bit", True, False, "0")
        ' The ALTER replaces the whole procedure, so every existing parameter and column is
        ' restated, with the three new flags added at the end of each list. They have no defaults,
        ' so every caller must now pass all three. Mode 'I' inserts a row, stamps DtCreation with
        ' GETDATE() and returns the new key through @IdComplCotisation using SCOPE_IDENTITY().
        ' Mode 'U' rewrites every column except DtCreation for the given key. Mode 'D' deletes
        ' that row. Any other @MODE does nothing. The INSERT column list and VALUES list match by
        ' position, so keep them in the same order.
        MyBase.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & Environment.NewLine &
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
                               "       @AvecForfaitCvoBovins bit," & Environment.NewLine &
                               "       @AvecPartGdsAsdaRech bit," & Environment.NewLine &
                               "       @AvecPartFMSE bit," & Environment.NewLine &
                               "       @AvecPartCaisseCoupDur bit," & Environment.NewLine &
                               "       @AvecForfaitElevageOcGds bit," & Environment.NewLine &
                               "       @AvecPartGdsOC bit," & Environment.NewLine &
                               "       @AvecPartFmseOC bit," & Environment.NewLine &
                               "       @AvecNewForfaitCvoOC bit," & Environment.NewLine &
                               "       @OvinsLaitNesAnneePassee decimal(5,0)," & Environment.NewLine &
                               "       @OvinsViandeNesAnneePassee decimal(5,0)," & Environment.NewLine &
                               "       @CaprinsLaitNesAnneePassee decimal(5,0)," & Environment.NewLine &
                               "       @CaprinsViandeNesAnneePassee decimal(5,0)," & Environment.NewLine &
                               "       @AvecCvoOvinsCaprins bit," & Environment.NewLine &
                               "       @AvecPartAsdaVerte bit," & Environment.NewLine &
                               "       @AvecPartAsdaJaune bit," & Environment.NewLine &
                               "       @AvecPartAsdaVerteJaune bit" & Environment.NewLine &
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
                               "                    AvecForfaitCvoBovins," & Environment.NewLine &
                               "                    AvecPartGdsAsdaRech," & Environment.NewLine &
                               "                    AvecPartFMSE," & Environment.NewLine &
                               "                    AvecPartCaisseCoupDur," & Environment.NewLine &
                               "                    AvecForfaitElevageOcGds," & Environment.NewLine &
                               "                    AvecPartGdsOC," & Environment.NewLine &
                               "                    AvecPartFmseOC," & Environment.NewLine &
                               "                    AvecNewForfaitCvoOC," & Environment.NewLine &
                               "                    OvinsLaitNesAnneePassee," & Environment.NewLine &
                               "                    OvinsViandeNesAnneePassee," & Environment.NewLine &
                               "                    CaprinsLaitNesAnneePassee," & Environment.NewLine &
                               "                    CaprinsViandeNesAnneePassee," & Environment.NewLine &
                               "                    AvecCvoOvinsCaprins," & Environment.NewLine &
                               "                    AvecPartAsdaVerte," & Environment.NewLine &
                               "                    AvecPartAsdaJaune," & Environment.NewLine &
                               "                    AvecPartAsdaVerteJaune)" & Environment.NewLine &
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
                               "                    @AvecForfaitCvoBovins," & Environment.NewLine &
                               "                    @AvecPartGdsAsdaRech," & Environment.NewLine &
                               "                    @AvecPartFMSE," & Environment.NewLine &
                               "                    @AvecPartCaisseCoupDur," & Environment.NewLine &
                               "                    @AvecForfaitElevageOcGds," & Environment.NewLine &
                               "                    @AvecPartGdsOC," & Environment.NewLine &
                               "                    @AvecPartFmseOC," & Environment.NewLine &
                               "                    @AvecNewForfaitCvoOC," & Environment.NewLine &
                               "                    @OvinsLaitNesAnneePassee," & Environment.NewLine &
                               "                    @OvinsViandeNesAnneePassee," & Environment.NewLine &
                               "                    @CaprinsLaitNesAnneePassee," & Environment.NewLine &
                               "                    @CaprinsViandeNesAnneePassee," & Environment.NewLine &
                               "                    @AvecCvoOvinsCaprins," & Environment.NewLine &
                               "                    @AvecPartAsdaVerte," & Environment.NewLine &
                               "                    @AvecPartAsdaJaune," & Environment.NewLine &
                               "                    @AvecPartAsdaVerteJaune);" & Environment.NewLine &
                               "            SET @IdComplCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
                               "            END" & Environment.NewLine & Environment.NewLine &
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
                               "                AvecForfaitCvoBovins=@AvecForfaitCvoBovins," & Environment.NewLine &
                               "                AvecPartGdsAsdaRech=@AvecPartGdsAsdaRech," & Environment.NewLine &
                               "                AvecPartFMSE=@AvecPartFMSE," & Environment.NewLine &
                               "                AvecPartCaisseCoupDur=@AvecPartCaisseCoupDur," & Environment.NewLine &
                               "                AvecForfaitElevageOcGds=@AvecForfaitElevageOcGds," & Environment.NewLine &
                               "                AvecPartGdsOC=@AvecPartGdsOC," & Environment.NewLine &
                               "                AvecPartFmseOC=@AvecPartFmseOC," & Environment.NewLine &
                               "                AvecNewForfaitCvoOC=@AvecNewForfaitCvoOC," & Environment.NewLine &
                               "                OvinsLaitNesAnneePassee=@OvinsLaitNesAnneePassee," & Environment.NewLine &
                               "                OvinsViandeNesAnneePassee=@OvinsViandeNesAnneePassee," & Environment.NewLine &
                               "                CaprinsLaitNesAnneePassee=@CaprinsLaitNesAnneePassee," & Environment.NewLine &
                               "                CaprinsViandeNesAnneePassee=@CaprinsViandeNesAnneePassee," & Environment.NewLine &
                               "                AvecCvoOvinsCaprins=@AvecCvoOvinsCaprins," & Environment.NewLine &
                               "                AvecPartAsdaVerte=@AvecPartAsdaVerte," & Environment.NewLine &
                               "                AvecPartAsdaJaune=@AvecPartAsdaJaune," & Environment.NewLine &
                               "                AvecPartAsdaVerteJaune=@AvecPartAsdaVerteJaune" & Environment.NewLine &
                               "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine & Environment.NewLine &
                               "     IF (@MODE='D')" & Environment.NewLine &
                               "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                               "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine & Environment.NewLine &
                               "END")
        ' Adds three entries under CodeRef 'COMODE', one per new flag. 'SQAV' is labelled for the
        ' <Vert> case, 'SQAJ' for <Jaune>, and 'SQAX' for both. Ordre is NULL for all three. These
        ' plain INSERTs have no existence check. Running them again on the same database either
        ' adds duplicate rows or fails, depending on the keys REF_DIVERS has. The labels are
        ' embedded in single-quoted SQL literals, so any label that contains an apostrophe would
        ' need it doubled.
        MyBase.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','SQAV','Moyenne Suivi APCA N-1 (Part ASDA - Si cheptel <Vert>)',NULL);")
        ' Same CodeRef and shape as the row above. Only ValRef and the cheptel colour in the label
        ' differ.
        MyBase.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','SQAJ','Moyenne Suivi APCA N-1 (Part ASDA - Si cheptel <Jaune>)',NULL);")
        ' Covers the case where both <Vert> and <Jaune> apply. It has its own code rather than
        ' being built from 'SQAV' and 'SQAJ'.
        MyBase.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','SQAX','Moyenne Suivi APCA N-1 (Part ASDA - Si cheptel <Vert> et <Jaune>)',NULL);")
    End Sub

End Class
End Namespace
