' Moves one database from schema version 109 to 110 by queueing SQL on a base updater that runs it
' later. The base class receives the data worker, the checker and the two version numbers from the
' constructor, then calls FillSqlCommands to collect the statements. The queue adds four
' whole-number livestock count columns to dbo.FAC_COMPL_COTISATION. It then rewrites the procedure
' that inserts, updates and deletes those rows, and the view that joins them onto invoices. Order
' matters: the procedure and the view name the new columns, so the columns must be queued first.
Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Completes an update of the Data from version 109 to version 110.
    ''' </summary>
    Friend NotInheritable Class Version0109To0110Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so the updater can be created with New and no setup. Everything the
        ''' step needs is fixed here and passed to the base class.
        ''' </summary>
        Public Sub New()
            ' Builds a fresh worker through the factory and a fresh checker for each updater, so
            ' an instance shares no state with other updaters. The 109 and 110 are the version
            ' this step starts from and the one it leads to. A chain of updaters can only join if
            ' the 110 here equals the start version of the next step.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 109, 110)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            'Ajout des nés de l'année passée ovins et caprins
            ' -----------------------------------------------------
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "OvinsLaitNesAnneePassee", "decimal(5, 0)", False)
            ' Each new column is decimal(5,0), so it holds whole numbers up to 99999. Storing
            ' 100000 fails with an arithmetic overflow. A value with a fraction loses it, for
            ' example 12.6 is stored as 13. All four calls pass the same False flag, so the
            ' columns are created alike. The matching procedure parameters have no default value.
            ' Every caller of dbo.Action_FAC_COMPL_COTISATION must therefore supply all four, even
            ' for 'D', or SQL Server rejects the call.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "OvinsViandeNesAnneePassee", "decimal(5, 0)", False)
            ' In the procedure, each new column appears three times: in the INSERT column list, in
            ' the VALUES list at the same position, and in the UPDATE SET list. The two INSERT
            ' lists are matched by position, not by name, so a column added to one list without
            ' the other shifts every later value. An 'U' or 'D' call with a key that matches no
            ' row affects zero rows and still completes normally.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "CaprinsLaitNesAnneePassee", "decimal(5, 0)", False)
            ' The view comes last because it is created WITH SCHEMABINDING. SQL Server checks
            ' every referenced column when the view is altered, so all four new columns must
            ' already exist. The binding also blocks later changes to the columns it uses.
            ' NbMvtTotal treats a null count as 0. With NbMvtPapier 3 and NbMvtElectronique 1, the
            ' total is 4 and TauxNotifElectronique is 1/4 = 0.25. When both counts are null or 0,
            ' the CASE returns 0 instead of dividing by zero. NbElementsVolaille counts the linked
            ' rows in FAC_COMPL_COTISATION_VOLAILLES and shows 0 when there are none.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "CaprinsViandeNesAnneePassee", "decimal(5, 0)", False)

            'Mise à jour de Action_FAC_COMPL_COTISATION
            ' -----------------------------------------------------
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & System.Environment.NewLine &
                                   "       @MODE char(1)," & System.Environment.NewLine &
                                   "       @IdComplCotisation int OUTPUT," & System.Environment.NewLine &
                                   "       @TypeTiers int," & System.Environment.NewLine &
                                   "       @CdAnnee char(2)," & System.Environment.NewLine &
                                   "       @CdOrganisme char(5)," & System.Environment.NewLine &
                                   "       @CdTypeCotisation int," & System.Environment.NewLine &
                                   "       @TypeFacture char(1)," & System.Environment.NewLine &
                                   "       @Commentaire varchar(255)," & System.Environment.NewLine &
                                   "       @Categorie varchar(4)," & System.Environment.NewLine &
                                   "       @AdhNotifElectronique bit," & System.Environment.NewLine &
                                   "       @SectCL varchar(3)," & System.Environment.NewLine &
                                   "       @DtEditLivreBovin datetime," & System.Environment.NewLine &
                                   "       @NbBovins decimal(6,2)," & System.Environment.NewLine &
                                   "       @NbPagesLivreBovin tinyint," & System.Environment.NewLine &
                                   "       @NbMvtPapier int," & System.Environment.NewLine &
                                   "       @NbMvtElectronique int," & System.Environment.NewLine &
                                   "       @NbMvtIgnore int," & System.Environment.NewLine &
                                   "       @AvecRemise bit," & System.Environment.NewLine &
                                   "       @QuantiteRemise decimal(8,2)," & System.Environment.NewLine &
                                   "       @AvecRemiseNotifElectronique bit," & System.Environment.NewLine &
                                   "       @AvecPartASDA bit," & System.Environment.NewLine &
                                   "       @AvecPartGDS bit," & System.Environment.NewLine &
                                   "       @AvecPartFDSEA bit," & System.Environment.NewLine &
                                   "       @AvecPartEDE bit," & System.Environment.NewLine &
                                   "       @AvecPartCaisseSolidarite bit," & System.Environment.NewLine &
                                   "       @AvecRemboursementN98 bit," & System.Environment.NewLine &
                                   "       @NbTotalN98 decimal(3,0)," & System.Environment.NewLine &
                                   "       @NbRemboursementN98 decimal(3,0)," & System.Environment.NewLine &
                                   "       @AvecCvoBovins bit," & System.Environment.NewLine &
                                   "       @UbeVache decimal(6,2)," & System.Environment.NewLine &
                                   "       @UbeAutreBovins decimal(6,2)," & System.Environment.NewLine &
                                   "       @AvecForfaitBovins bit," & System.Environment.NewLine &
                                   "       @AvecNbBovins bit," & System.Environment.NewLine &
                                   "       @AvecForfaitOC bit," & System.Environment.NewLine &
                                   "       @AvecForfaitCvoOC bit," & System.Environment.NewLine &
                                   "       @AvecCvoOvins bit," & System.Environment.NewLine &
                                   "       @AvecCvoCaprins bit," & System.Environment.NewLine &
                                   "       @AnneeRecensementOC varchar(4)," & System.Environment.NewLine &
                                   "       @OvinsLaitReproducteurs decimal(5,0)," & System.Environment.NewLine &
                                   "       @OvinsViandeReproducteurs decimal(5,0)," & System.Environment.NewLine &
                                   "       @CaprinsLaitReproducteurs decimal(5,0)," & System.Environment.NewLine &
                                   "       @CaprinsViandeReproducteurs decimal(5,0)," & System.Environment.NewLine &
                                   "       @OvinsEngraissesAnneePassee decimal(5,0)," & System.Environment.NewLine &
                                   "       @CaprinsEngraissesAnneePassee decimal(5,0)," & System.Environment.NewLine &
                                   "       @DtValeur datetime," & System.Environment.NewLine &
                                   "       @NumDetenteur varchar(12)," & System.Environment.NewLine &
                                   "       @ModeNbBovins varchar(4)," & System.Environment.NewLine &
                                   "       @AvecAboNotifElec bit," & System.Environment.NewLine &
                                   "       @EstAboEstElevageBovin bit," & System.Environment.NewLine &
                                   "       @EstAboEstElevageOvin bit," & System.Environment.NewLine &
                                   "       @EstAboSiteNeutreBovin bit," & System.Environment.NewLine &
                                   "       @EstAboSiteNeutreOvin bit," & System.Environment.NewLine &
                                   "       @EstAboFTP bit," & System.Environment.NewLine &
                                   "       @AvecAboCPB bit," & System.Environment.NewLine &
                                   "       @AvecDocCircOC bit," & System.Environment.NewLine &
                                   "       @NbDocCircOC int," & System.Environment.NewLine &
                                   "       @CdTransfertDetteAtm int," & System.Environment.NewLine &
                                   "       @AvecForfaitElevageBovin bit," & System.Environment.NewLine &
                                   "       @AvecForfaitElevageBovinGDS bit," & System.Environment.NewLine &
                                   "       @AvecForfaitElevageVolaille bit," & System.Environment.NewLine &
                                   "       @AvecCvoVolaille bit," & System.Environment.NewLine &
                                   "       @AvecPartCaisseSolidarite2 bit," & System.Environment.NewLine &
                                   "       @AvecFactBouclesN10 bit," & System.Environment.NewLine &
                                   "       @NbBouclesN10HDX smallint," & System.Environment.NewLine &
                                   "       @NbBouclesN10FDX smallint," & System.Environment.NewLine &
                                   "       @AvecFactBouclesR2Elec bit," & System.Environment.NewLine &
                                   "       @NbBouclesR2HDX smallint," & System.Environment.NewLine &
                                   "       @NbBouclesR2FDX smallint," & System.Environment.NewLine &
                                   "       @NumeroTiers varchar(16)," & System.Environment.NewLine &
                                   "       @CdComplCotisTrfAtm int," & System.Environment.NewLine &
                                   "       @CdOrganismePrest char(5)," & System.Environment.NewLine &
                                   "       @AvecForfaitCvoBovins bit," & System.Environment.NewLine &
                                   "       @AvecPartGdsAsdaRech bit," & System.Environment.NewLine &
                                   "       @AvecPartFMSE bit," & System.Environment.NewLine &
                                   "       @AvecPartCaisseCoupDur bit," & System.Environment.NewLine &
                                   "       @AvecForfaitElevageOcGds bit," & System.Environment.NewLine &
                                   "       @AvecPartGdsOC bit," & System.Environment.NewLine &
                                   "       @AvecPartFmseOC bit," & System.Environment.NewLine &
                                   "       @AvecNewForfaitCvoOC bit," & System.Environment.NewLine &
                                   "       @OvinsLaitNesAnneePassee decimal(5,0)," & System.Environment.NewLine &
                                   "       @OvinsViandeNesAnneePassee decimal(5,0)," & System.Environment.NewLine &
                                   "       @CaprinsLaitNesAnneePassee decimal(5,0)," & System.Environment.NewLine &
                                   "       @CaprinsViandeNesAnneePassee decimal(5,0)" & System.Environment.NewLine &
                                   "AS" & System.Environment.NewLine &
                                   "BEGIN" & System.Environment.NewLine &
                                   "     IF (@MODE='I')" & System.Environment.NewLine &
                                   "            BEGIN" & System.Environment.NewLine &
                                   "            INSERT INTO dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
                                   "                   (TypeTiers," & System.Environment.NewLine &
                                   "                    CdAnnee," & System.Environment.NewLine &
                                   "                    CdOrganisme," & System.Environment.NewLine &
                                   "                    CdTypeCotisation," & System.Environment.NewLine &
                                   "                    TypeFacture," & System.Environment.NewLine &
                                   "                    DtCreation," & System.Environment.NewLine &
                                   "                    Commentaire," & System.Environment.NewLine &
                                   "                    Categorie," & System.Environment.NewLine &
                                   "                    AdhNotifElectronique," & System.Environment.NewLine &
                                   "                    SectCL," & System.Environment.NewLine &
                                   "                    DtEditLivreBovin," & System.Environment.NewLine &
                                   "                    NbBovins," & System.Environment.NewLine &
                                   "                    NbPagesLivreBovin," & System.Environment.NewLine &
                                   "                    NbMvtPapier," & System.Environment.NewLine &
                                   "                    NbMvtElectronique," & System.Environment.NewLine &
                                   "                    NbMvtIgnore," & System.Environment.NewLine &
                                   "                    AvecRemise," & System.Environment.NewLine &
                                   "                    QuantiteRemise," & System.Environment.NewLine &
                                   "                    AvecRemiseNotifElectronique," & System.Environment.NewLine &
                                   "                    AvecPartASDA," & System.Environment.NewLine &
                                   "                    AvecPartGDS," & System.Environment.NewLine &
                                   "                    AvecPartFDSEA," & System.Environment.NewLine &
                                   "                    AvecPartEDE," & System.Environment.NewLine &
                                   "                    AvecPartCaisseSolidarite," & System.Environment.NewLine &
                                   "                    AvecRemboursementN98," & System.Environment.NewLine &
                                   "                    NbTotalN98," & System.Environment.NewLine &
                                   "                    NbRemboursementN98," & System.Environment.NewLine &
                                   "                    AvecCvoBovins," & System.Environment.NewLine &
                                   "                    UbeVache," & System.Environment.NewLine &
                                   "                    UbeAutreBovins," & System.Environment.NewLine &
                                   "                    AvecForfaitBovins," & System.Environment.NewLine &
                                   "                    AvecNbBovins," & System.Environment.NewLine &
                                   "                    AvecForfaitOC," & System.Environment.NewLine &
                                   "                    AvecForfaitCvoOC," & System.Environment.NewLine &
                                   "                    AvecCvoOvins," & System.Environment.NewLine &
                                   "                    AvecCvoCaprins," & System.Environment.NewLine &
                                   "                    AnneeRecensementOC," & System.Environment.NewLine &
                                   "                    OvinsLaitReproducteurs," & System.Environment.NewLine &
                                   "                    OvinsViandeReproducteurs," & System.Environment.NewLine &
                                   "                    CaprinsLaitReproducteurs," & System.Environment.NewLine &
                                   "                    CaprinsViandeReproducteurs," & System.Environment.NewLine &
                                   "                    OvinsEngraissesAnneePassee," & System.Environment.NewLine &
                                   "                    CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
                                   "                    DtValeur," & System.Environment.NewLine &
                                   "                    NumDetenteur," & System.Environment.NewLine &
                                   "                    ModeNbBovins," & System.Environment.NewLine &
                                   "                    AvecAboNotifElec," & System.Environment.NewLine &
                                   "                    EstAboEstElevageBovin," & System.Environment.NewLine &
                                   "                    EstAboEstElevageOvin," & System.Environment.NewLine &
                                   "                    EstAboSiteNeutreBovin," & System.Environment.NewLine &
                                   "                    EstAboSiteNeutreOvin," & System.Environment.NewLine &
                                   "                    EstAboFTP," & System.Environment.NewLine &
                                   "                    AvecAboCPB," & System.Environment.NewLine &
                                   "                    AvecDocCircOC," & System.Environment.NewLine &
                                   "                    NbDocCircOC," & System.Environment.NewLine &
                                   "                    CdTransfertDetteAtm," & System.Environment.NewLine &
                                   "                    AvecForfaitElevageBovin," & System.Environment.NewLine &
                                   "                    AvecForfaitElevageBovinGDS," & System.Environment.NewLine &
                                   "                    AvecForfaitElevageVolaille," & System.Environment.NewLine &
                                   "                    AvecCvoVolaille," & System.Environment.NewLine &
                                   "                    AvecPartCaisseSolidarite2," & System.Environment.NewLine &
                                   "                    AvecFactBouclesN10," & System.Environment.NewLine &
                                   "                    NbBouclesN10HDX," & System.Environment.NewLine &
                                   "                    NbBouclesN10FDX," & System.Environment.NewLine &
                                   "                    AvecFactBouclesR2Elec," & System.Environment.NewLine &
                                   "                    NbBouclesR2HDX," & System.Environment.NewLine &
                                   "                    NbBouclesR2FDX," & System.Environment.NewLine &
                                   "                    NumeroTiers," & System.Environment.NewLine &
                                   "                    CdComplCotisTrfAtm," & System.Environment.NewLine &
                                   "                    CdOrganismePrest," & System.Environment.NewLine &
                                   "                    AvecForfaitCvoBovins," & System.Environment.NewLine &
                                   "                    AvecPartGdsAsdaRech," & System.Environment.NewLine &
                                   "                    AvecPartFMSE," & System.Environment.NewLine &
                                   "                    AvecPartCaisseCoupDur," & System.Environment.NewLine &
                                   "                    AvecForfaitElevageOcGds," & System.Environment.NewLine &
                                   "                    AvecPartGdsOC," & System.Environment.NewLine &
                                   "                    AvecPartFmseOC," & System.Environment.NewLine &
                                   "                    AvecNewForfaitCvoOC," & System.Environment.NewLine &
                                   "                    OvinsLaitNesAnneePassee," & System.Environment.NewLine &
                                   "                    OvinsViandeNesAnneePassee," & System.Environment.NewLine &
                                   "                    CaprinsLaitNesAnneePassee," & System.Environment.NewLine &
                                   "                    CaprinsViandeNesAnneePassee)" & System.Environment.NewLine &
                                   "            VALUES" & System.Environment.NewLine &
                                   "                   (@TypeTiers," & System.Environment.NewLine &
                                   "                    @CdAnnee," & System.Environment.NewLine &
                                   "                    @CdOrganisme," & System.Environment.NewLine &
                                   "                    @CdTypeCotisation," & System.Environment.NewLine &
                                   "                    @TypeFacture," & System.Environment.NewLine &
                                   "                    GETDATE()," & System.Environment.NewLine &
                                   "                    @Commentaire," & System.Environment.NewLine &
                                   "                    @Categorie," & System.Environment.NewLine &
                                   "                    @AdhNotifElectronique," & System.Environment.NewLine &
                                   "                    @SectCL," & System.Environment.NewLine &
                                   "                    @DtEditLivreBovin," & System.Environment.NewLine &
                                   "                    @NbBovins," & System.Environment.NewLine &
                                   "                    @NbPagesLivreBovin," & System.Environment.NewLine &
                                   "                    @NbMvtPapier," & System.Environment.NewLine &
                                   "                    @NbMvtElectronique," & System.Environment.NewLine &
                                   "                    @NbMvtIgnore," & System.Environment.NewLine &
                                   "                    @AvecRemise," & System.Environment.NewLine &
                                   "                    @QuantiteRemise," & System.Environment.NewLine &
                                   "                    @AvecRemiseNotifElectronique," & System.Environment.NewLine &
                                   "                    @AvecPartASDA," & System.Environment.NewLine &
                                   "                    @AvecPartGDS," & System.Environment.NewLine &
                                   "                    @AvecPartFDSEA," & System.Environment.NewLine &
                                   "                    @AvecPartEDE," & System.Environment.NewLine &
                                   "                    @AvecPartCaisseSolidarite," & System.Environment.NewLine &
                                   "                    @AvecRemboursementN98," & System.Environment.NewLine &
                                   "                    @NbTotalN98," & System.Environment.NewLine &
                                   "                    @NbRemboursementN98," & System.Environment.NewLine &
                                   "                    @AvecCvoBovins," & System.Environment.NewLine &
                                   "                    @UbeVache," & System.Environment.NewLine &
                                   "                    @UbeAutreBovins," & System.Environment.NewLine &
                                   "                    @AvecForfaitBovins," & System.Environment.NewLine &
                                   "                    @AvecNbBovins," & System.Environment.NewLine &
                                   "                    @AvecForfaitOC," & System.Environment.NewLine &
                                   "                    @AvecForfaitCvoOC," & System.Environment.NewLine &
                                   "                    @AvecCvoOvins," & System.Environment.NewLine &
                                   "                    @AvecCvoCaprins," & System.Environment.NewLine &
                                   "                    @AnneeRecensementOC," & System.Environment.NewLine &
                                   "                    @OvinsLaitReproducteurs," & System.Environment.NewLine &
                                   "                    @OvinsViandeReproducteurs," & System.Environment.NewLine &
                                   "                    @CaprinsLaitReproducteurs," & System.Environment.NewLine &
                                   "                    @CaprinsViandeReproducteurs," & System.Environment.NewLine &
                                   "                    @OvinsEngraissesAnneePassee," & System.Environment.NewLine &
                                   "                    @CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
                                   "                    @DtValeur," & System.Environment.NewLine &
                                   "                    @NumDetenteur," & System.Environment.NewLine &
                                   "                    @ModeNbBovins," & System.Environment.NewLine &
                                   "                    @AvecAboNotifElec," & System.Environment.NewLine &
                                   "                    @EstAboEstElevageBovin," & System.Environment.NewLine &
                                   "                    @EstAboEstElevageOvin," & System.Environment.NewLine &
                                   "                    @EstAboSiteNeutreBovin," & System.Environment.NewLine &
                                   "                    @EstAboSiteNeutreOvin," & System.Environment.NewLine &
                                   "                    @EstAboFTP," & System.Environment.NewLine &
                                   "                    @AvecAboCPB," & System.Environment.NewLine &
                                   "                    @AvecDocCircOC," & System.Environment.NewLine &
                                   "                    @NbDocCircOC," & System.Environment.NewLine &
                                   "                    @CdTransfertDetteAtm," & System.Environment.NewLine &
                                   "                    @AvecForfaitElevageBovin," & System.Environment.NewLine &
                                   "                    @AvecForfaitElevageBovinGDS," & System.Environment.NewLine &
                                   "                    @AvecForfaitElevageVolaille," & System.Environment.NewLine &
                                   "                    @AvecCvoVolaille," & System.Environment.NewLine &
                                   "                    @AvecPartCaisseSolidarite2," & System.Environment.NewLine &
                                   "                    @AvecFactBouclesN10," & System.Environment.NewLine &
                                   "                    @NbBouclesN10HDX," & System.Environment.NewLine &
                                   "                    @NbBouclesN10FDX," & System.Environment.NewLine &
                                   "                    @AvecFactBouclesR2Elec," & System.Environment.NewLine &
                                   "                    @NbBouclesR2HDX," & System.Environment.NewLine &
                                   "                    @NbBouclesR2FDX," & System.Environment.NewLine &
                                   "                    @NumeroTiers," & System.Environment.NewLine &
                                   "                    @CdComplCotisTrfAtm," & System.Environment.NewLine &
                                   "                    @CdOrganismePrest," & System.Environment.NewLine &
                                   "                    @AvecForfaitCvoBovins," & System.Environment.NewLine &
                                   "                    @AvecPartGdsAsdaRech," & System.Environment.NewLine &
                                   "                    @AvecPartFMSE," & System.Environment.NewLine &
                                   "                    @AvecPartCaisseCoupDur," & System.Environment.NewLine &
                                   "                    @AvecForfaitElevageOcGds," & System.Environment.NewLine &
                                   "                    @AvecPartGdsOC," & System.Environment.NewLine &
                                   "                    @AvecPartFmseOC," & System.Environment.NewLine &
                                   "                    @AvecNewForfaitCvoOC," & System.Environment.NewLine &
                                   "                    @OvinsLaitNesAnneePassee," & System.Environment.NewLine &
                                   "                    @OvinsViandeNesAnneePassee," & System.Environment.NewLine &
                                   "                    @CaprinsLaitNesAnneePassee," & System.Environment.NewLine &
                                   "                    @CaprinsViandeNesAnneePassee);" & System.Environment.NewLine &
                                   "            SET @IdComplCotisation = SCOPE_IDENTITY();" & System.Environment.NewLine &
                                   "            END" & System.Environment.NewLine &
                                   System.Environment.NewLine &
                                   "     IF (@MODE='U')" & System.Environment.NewLine &
                                   "            UPDATE dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
                                   "            SET TypeTiers=@TypeTiers," & System.Environment.NewLine &
                                   "                CdAnnee=@CdAnnee," & System.Environment.NewLine &
                                   "                CdOrganisme=@CdOrganisme," & System.Environment.NewLine &
                                   "                CdTypeCotisation=@CdTypeCotisation," & System.Environment.NewLine &
                                   "                TypeFacture=@TypeFacture," & System.Environment.NewLine &
                                   "                Commentaire=@Commentaire," & System.Environment.NewLine &
                                   "                Categorie=@Categorie," & System.Environment.NewLine &
                                   "                AdhNotifElectronique=@AdhNotifElectronique," & System.Environment.NewLine &
                                   "                SectCL=@SectCL," & System.Environment.NewLine &
                                   "                DtEditLivreBovin=@DtEditLivreBovin," & System.Environment.NewLine &
                                   "                NbBovins=@NbBovins," & System.Environment.NewLine &
                                   "                NbPagesLivreBovin=@NbPagesLivreBovin," & System.Environment.NewLine &
                                   "                NbMvtPapier=@NbMvtPapier," & System.Environment.NewLine &
                                   "                NbMvtElectronique=@NbMvtElectronique," & System.Environment.NewLine &
                                   "                NbMvtIgnore=@NbMvtIgnore," & System.Environment.NewLine &
                                   "                AvecRemise=@AvecRemise," & System.Environment.NewLine &
                                   "                QuantiteRemise=@QuantiteRemise," & System.Environment.NewLine &
                                   "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & System.Environment.NewLine &
                                   "                AvecPartASDA=@AvecPartASDA," & System.Environment.NewLine &
                                   "                AvecPartGDS=@AvecPartGDS," & System.Environment.NewLine &
                                   "                AvecPartFDSEA=@AvecPartFDSEA," & System.Environment.NewLine &
                                   "                AvecPartEDE=@AvecPartEDE," & System.Environment.NewLine &
                                   "                AvecPartCaisseSolidarite=@AvecPartCaisseSolidarite," & System.Environment.NewLine &
                                   "                AvecRemboursementN98=@AvecRemboursementN98," & System.Environment.NewLine &
                                   "                NbTotalN98=@NbTotalN98," & System.Environment.NewLine &
                                   "                NbRemboursementN98=@NbRemboursementN98," & System.Environment.NewLine &
                                   "                AvecCvoBovins=@AvecCvoBovins," & System.Environment.NewLine &
                                   "                UbeVache=@UbeVache," & System.Environment.NewLine &
                                   "                UbeAutreBovins=@UbeAutreBovins," & System.Environment.NewLine &
                                   "                AvecForfaitBovins=@AvecForfaitBovins," & System.Environment.NewLine &
                                   "                AvecNbBovins=@AvecNbBovins," & System.Environment.NewLine &
                                   "                AvecForfaitOC=@AvecForfaitOC," & System.Environment.NewLine &
                                   "                AvecForfaitCvoOC=@AvecForfaitCvoOC," & System.Environment.NewLine &
                                   "                AvecCvoOvins=@AvecCvoOvins," & System.Environment.NewLine &
                                   "                AvecCvoCaprins=@AvecCvoCaprins," & System.Environment.NewLine &
                                   "                AnneeRecensementOC=@AnneeRecensementOC," & System.Environment.NewLine &
                                   "                OvinsLaitReproducteurs=@OvinsLaitReproducteurs," & System.Environment.NewLine &
                                   "                OvinsViandeReproducteurs=@OvinsViandeReproducteurs," & System.Environment.NewLine &
                                   "                CaprinsLaitReproducteurs=@CaprinsLaitReproducteurs," & System.Environment.NewLine &
                                   "                CaprinsViandeReproducteurs=@CaprinsViandeReproducteurs," & System.Environment.NewLine &
                                   "                OvinsEngraissesAnneePassee=@OvinsEngraissesAnneePassee," & System.Environment.NewLine &
                                   "                CaprinsEngraissesAnneePassee=@CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
                                   "                DtValeur=@DtValeur," & System.Environment.NewLine &
                                   "                NumDetenteur=@NumDetenteur," & System.Environment.NewLine &
                                   "                ModeNbBovins=@ModeNbBovins," & System.Environment.NewLine &
                                   "                AvecAboNotifElec=@AvecAboNotifElec," & System.Environment.NewLine &
                                   "                EstAboEstElevageBovin=@EstAboEstElevageBovin," & System.Environment.NewLine &
                                   "                EstAboEstElevageOvin=@EstAboEstElevageOvin," & System.Environment.NewLine &
                                   "                EstAboSiteNeutreBovin=@EstAboSiteNeutreBovin," & System.Environment.NewLine &
                                   "                EstAboSiteNeutreOvin=@EstAboSiteNeutreOvin," & System.Environment.NewLine &
                                   "                EstAboFTP=@EstAboFTP," & System.Environment.NewLine &
                                   "                AvecAboCPB=@AvecAboCPB," & System.Environment.NewLine &
                                   "                AvecDocCircOC=@AvecDocCircOC," & System.Environment.NewLine &
                                   "                NbDocCircOC=@NbDocCircOC," & System.Environment.NewLine &
                                   "                CdTransfertDetteAtm=@CdTransfertDetteAtm," & System.Environment.NewLine &
                                   "                AvecForfaitElevageBovin=@AvecForfaitElevageBovin," & System.Environment.NewLine &
                                   "                AvecForfaitElevageBovinGDS=@AvecForfaitElevageBovinGDS," & System.Environment.NewLine &
                                   "                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille," & System.Environment.NewLine &
                                   "                AvecCvoVolaille=@AvecCvoVolaille," & System.Environment.NewLine &
                                   "                AvecPartCaisseSolidarite2=@AvecPartCaisseSolidarite2," & System.Environment.NewLine &
                                   "                AvecFactBouclesN10=@AvecFactBouclesN10," & System.Environment.NewLine &
                                   "                NbBouclesN10HDX=@NbBouclesN10HDX," & System.Environment.NewLine &
                                   "                NbBouclesN10FDX=@NbBouclesN10FDX," & System.Environment.NewLine &
                                   "                AvecFactBouclesR2Elec=@AvecFactBouclesR2Elec," & System.Environment.NewLine &
                                   "                NbBouclesR2HDX=@NbBouclesR2HDX," & System.Environment.NewLine &
                                   "                NbBouclesR2FDX=@NbBouclesR2FDX," & System.Environment.NewLine &
                                   "                NumeroTiers=@NumeroTiers," & System.Environment.NewLine &
                                   "                CdComplCotisTrfAtm=@CdComplCotisTrfAtm," & System.Environment.NewLine &
                                   "                CdOrganismePrest=@CdOrganismePrest," & System.Environment.NewLine &
                                   "                AvecForfaitCvoBovins=@AvecForfaitCvoBovins," & System.Environment.NewLine &
                                   "                AvecPartGdsAsdaRech=@AvecPartGdsAsdaRech," & System.Environment.NewLine &
                                   "                AvecPartFMSE=@AvecPartFMSE," & System.Environment.NewLine &
                                   "                AvecPartCaisseCoupDur=@AvecPartCaisseCoupDur," & System.Environment.NewLine &
                                   "                AvecForfaitElevageOcGds=@AvecForfaitElevageOcGds," & System.Environment.NewLine &
                                   "                AvecPartGdsOC=@AvecPartGdsOC," & System.Environment.NewLine &
                                   "                AvecPartFmseOC=@AvecPartFmseOC," & System.Environment.NewLine &
                                   "                AvecNewForfaitCvoOC=@AvecNewForfaitCvoOC," & System.Environment.NewLine &
                                   "                OvinsLaitNesAnneePassee=@OvinsLaitNesAnneePassee," & System.Environment.NewLine &
                                   "                OvinsViandeNesAnneePassee=@OvinsViandeNesAnneePassee," & System.Environment.NewLine &
                                   "                CaprinsLaitNesAnneePassee=@CaprinsLaitNesAnneePassee," & System.Environment.NewLine &
                                   "                CaprinsViandeNesAnneePassee=@CaprinsViandeNesAnneePassee" & System.Environment.NewLine &
                                   "            WHERE IdComplCotisation=@IdComplCotisation;" & System.Environment.NewLine &
                                   System.Environment.NewLine &
                                   "     IF (@MODE='D')" & System.Environment.NewLine &
                                   "            DELETE FROM dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
                                   "            WHERE IdComplCotisation = @IdComplCotisation;" & System.Environment.NewLine &
                                   System.Environment.NewLine &
                                   "END")

            'Mise à jour de V_FAC_FACTURE_COTISATION
            ' -----------------------------------------------------
            EnqueueWithInfo("ALTER VIEW dbo.V_FAC_FACTURE_COTISATION" & System.Environment.NewLine &
                             "WITH SCHEMABINDING" & System.Environment.NewLine &
                             "AS" & System.Environment.NewLine &
                             "  SELECT f.IdFacture," & System.Environment.NewLine &
                             "         f.TypeTiers," & System.Environment.NewLine &
                             "         f.NumeroTiers," & System.Environment.NewLine &
                             "         f.NumDetenteur," & System.Environment.NewLine &
                             "         f.TypeFacture," & System.Environment.NewLine &
                             "         f.Annee," & System.Environment.NewLine &
                             "         f.NumOrdre," & System.Environment.NewLine &
                             "         f.CdOrganisme," & System.Environment.NewLine &
                             "         f.Destinataire1," & System.Environment.NewLine &
                             "         f.Destinataire2," & System.Environment.NewLine &
                             "         f.ComplAdresse," & System.Environment.NewLine &
                             "         f.AdresseVoie," & System.Environment.NewLine &
                             "         f.DistribSpeciale," & System.Environment.NewLine &
                             "         f.CPostal," & System.Environment.NewLine &
                             "         f.Commune," & System.Environment.NewLine &
                             "         f.Pays," & System.Environment.NewLine &
                             "         f.DtCreation," & System.Environment.NewLine &
                             "         f.UserCreation," & System.Environment.NewLine &
                             "         f.OrigineCreation," & System.Environment.NewLine &
                             "         f.DtMiseEnFact," & System.Environment.NewLine &
                             "         f.CdDemandeFact," & System.Environment.NewLine &
                             "         f.DtLimitePaiement," & System.Environment.NewLine &
                             "         f.Annule," & System.Environment.NewLine &
                             "         f.DtValeur," & System.Environment.NewLine &
                             "         f.Statut," & System.Environment.NewLine &
                             "         f.DtAnnulation," & System.Environment.NewLine &
                             "         f.MotifAnnulation," & System.Environment.NewLine &
                             "         f.UserAnnulation," & System.Environment.NewLine &
                             "         f.Observations," & System.Environment.NewLine &
                             "         f.SectCL," & System.Environment.NewLine &
                             "         f.MoisCL," & System.Environment.NewLine &
                             "         f.DtRealisationPrestation," & System.Environment.NewLine &
                             "         f.CdCommande," & System.Environment.NewLine &
                             "         f.CdComplCotisation," & System.Environment.NewLine &
                             "         f.CdPrestation," & System.Environment.NewLine &
                             "         f.CdLotPaiements," & System.Environment.NewLine &
                             "         f.OrdreLotPaiements," & System.Environment.NewLine &
                             "         f.CodePrestation," & System.Environment.NewLine &
                             "         f.CategoriePrestation," & System.Environment.NewLine &
                             "         f.LibPrestation," & System.Environment.NewLine &
                             "         f.LibTypeFacture," & System.Environment.NewLine &
                             "         f.LibOrigineCreation," & System.Environment.NewLine &
                             "         f.LibStatutLong," & System.Environment.NewLine &
                             "         f.LibStatutCourt," & System.Environment.NewLine &
                             "         f.CodeComptabilite," & System.Environment.NewLine &
                             "         f.LibOrganismeNomCourt," & System.Environment.NewLine &
                             "         f.LibOrganismeNomLong," & System.Environment.NewLine &
                             "         f.NbArticles," & System.Environment.NewLine &
                             "         f.BrutHT," & System.Environment.NewLine &
                             "         f.BrutTVA," & System.Environment.NewLine &
                             "         f.BrutTTC," & System.Environment.NewLine &
                             "         f.RemiseHT," & System.Environment.NewLine &
                             "         f.RemiseTVA," & System.Environment.NewLine &
                             "         f.RemiseTTC," & System.Environment.NewLine &
                             "         f.NetHT," & System.Environment.NewLine &
                             "         f.NetTVA," & System.Environment.NewLine &
                             "         f.NetTTC," & System.Environment.NewLine &
                             "         f.NbPaiements," & System.Environment.NewLine &
                             "         f.DerniereDatePaiement," & System.Environment.NewLine &
                             "         f.TotalPaye," & System.Environment.NewLine &
                             "         f.ResteAPayer," & System.Environment.NewLine &
                             "         f.CdBordereauATM," & System.Environment.NewLine &
                             "         f.CdMuseTitre," & System.Environment.NewLine &
                             "         f.AjustementSuiteTitre," & System.Environment.NewLine &
                             "         f.CdComptabilite," & System.Environment.NewLine &
                             "         f.Exercice," & System.Environment.NewLine &
                             "         f.DtTitre," & System.Environment.NewLine &
                             "         f.NumTitre," & System.Environment.NewLine &
                             "         f.TotalTtcTitre," & System.Environment.NewLine &
                             "         f.ResteAPayerTitre," & System.Environment.NewLine &
                             "         f.DtDerniereRelance," & System.Environment.NewLine &
                             "         f.NiveauRelance," & System.Environment.NewLine &
                             "         c.CdTypeCotisation," & System.Environment.NewLine &
                             "         c.Commentaire," & System.Environment.NewLine &
                             "         c.Categorie," & System.Environment.NewLine &
                             "         c.AdhNotifElectronique," & System.Environment.NewLine &
                             "         c.DtEditLivreBovin," & System.Environment.NewLine &
                             "         c.NbBovins," & System.Environment.NewLine &
                             "         c.NbPagesLivreBovin," & System.Environment.NewLine &
                             "         c.NbMvtPapier," & System.Environment.NewLine &
                             "         c.NbMvtElectronique," & System.Environment.NewLine &
                             "         c.NbMvtIgnore," & System.Environment.NewLine &
                             "         (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)) AS NbMvtTotal," & System.Environment.NewLine &
                             "         (CASE (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0))" & System.Environment.NewLine &
                             "          WHEN 0" & System.Environment.NewLine &
                             "          THEN 0" & System.Environment.NewLine &
                             "          ELSE CONVERT(decimal(5,0),ISNULL(c.NbMvtElectronique,0)) / CONVERT(decimal(5,0),(ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)))" & System.Environment.NewLine &
                             "          END) AS TauxNotifElectronique," & System.Environment.NewLine &
                             "         c.AvecRemise," & System.Environment.NewLine &
                             "         c.QuantiteRemise," & System.Environment.NewLine &
                             "         c.AvecRemiseNotifElectronique," & System.Environment.NewLine &
                             "         c.AvecPartASDA," & System.Environment.NewLine &
                             "         c.AvecPartGDS," & System.Environment.NewLine &
                             "         c.AvecPartFDSEA," & System.Environment.NewLine &
                             "         c.AvecPartEDE," & System.Environment.NewLine &
                             "         c.AvecPartCaisseSolidarite," & System.Environment.NewLine &
                             "         c.AvecRemboursementN98," & System.Environment.NewLine &
                             "         c.NbTotalN98," & System.Environment.NewLine &
                             "         c.NbRemboursementN98," & System.Environment.NewLine &
                             "         c.AvecCvoBovins," & System.Environment.NewLine &
                             "         c.UbeVache," & System.Environment.NewLine &
                             "         c.UbeAutreBovins," & System.Environment.NewLine &
                             "         c.AvecForfaitBovins," & System.Environment.NewLine &
                             "         c.AvecNbBovins," & System.Environment.NewLine &
                             "         c.AvecForfaitOC," & System.Environment.NewLine &
                             "         c.AvecForfaitCvoOC," & System.Environment.NewLine &
                             "         c.AvecCvoOvins," & System.Environment.NewLine &
                             "         c.AvecCvoCaprins," & System.Environment.NewLine &
                             "         c.AnneeRecensementOC," & System.Environment.NewLine &
                             "         c.OvinsLaitReproducteurs," & System.Environment.NewLine &
                             "         c.OvinsViandeReproducteurs," & System.Environment.NewLine &
                             "         c.CaprinsLaitReproducteurs," & System.Environment.NewLine &
                             "         c.CaprinsViandeReproducteurs," & System.Environment.NewLine &
                             "         c.OvinsEngraissesAnneePassee," & System.Environment.NewLine &
                             "         c.CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
                             "         c.ModeNbBovins," & System.Environment.NewLine &
                             "         c.AvecAboNotifElec," & System.Environment.NewLine &
                             "         c.EstAboEstElevageBovin," & System.Environment.NewLine &
                             "         c.EstAboEstElevageOvin," & System.Environment.NewLine &
                             "         c.EstAboSiteNeutreBovin," & System.Environment.NewLine &
                             "         c.EstAboSiteNeutreOvin," & System.Environment.NewLine &
                             "         c.EstAboFTP," & System.Environment.NewLine &
                             "         c.AvecAboCPB," & System.Environment.NewLine &
                             "         c.AvecDocCircOC," & System.Environment.NewLine &
                             "         c.NbDocCircOC," & System.Environment.NewLine &
                             "         c.CdTransfertDetteAtm," & System.Environment.NewLine &
                             "         c.AvecForfaitElevageBovin," & System.Environment.NewLine &
                             "         c.AvecForfaitElevageBovinGDS," & System.Environment.NewLine &
                             "         c.AvecForfaitElevageVolaille," & System.Environment.NewLine &
                             "         c.AvecCvoVolaille," & System.Environment.NewLine &
                             "         c.AvecPartCaisseSolidarite2," & System.Environment.NewLine &
                             "         c.AvecFactBouclesN10," & System.Environment.NewLine &
                             "         c.NbBouclesN10HDX," & System.Environment.NewLine &
                             "         c.NbBouclesN10FDX," & System.Environment.NewLine &
                             "         c.AvecFactBouclesR2Elec," & System.Environment.NewLine &
                             "         c.NbBouclesR2HDX," & System.Environment.NewLine &
                             "         c.NbBouclesR2FDX," & System.Environment.NewLine &
                             "         ISNULL(vol.NbElements, 0) AS NbElementsVolaille," & System.Environment.NewLine &
                             "         c.CdComplCotisTrfAtm," & System.Environment.NewLine &
                             "         c.CdOrganismePrest," & System.Environment.NewLine &
                             "         c.AvecForfaitCvoBovins," & System.Environment.NewLine &
                             "         c.AvecPartGdsAsdaRech," & System.Environment.NewLine &
                             "         c.AvecPartFMSE," & System.Environment.NewLine &
                             "         c.AvecPartCaisseCoupDur," & System.Environment.NewLine &
                             "         c.AvecForfaitElevageOcGds," & System.Environment.NewLine &
                             "         c.AvecPartGdsOC," & System.Environment.NewLine &
                             "         c.AvecPartFmseOC," & System.Environment.NewLine &
                             "         c.AvecNewForfaitCvoOC," & System.Environment.NewLine &
                             "         c.OvinsLaitNesAnneePassee," & System.Environment.NewLine &
                             "         c.OvinsViandeNesAnneePassee," & System.Environment.NewLine &
                             "         c.CaprinsLaitNesAnneePassee," & System.Environment.NewLine &
                             "         c.CaprinsViandeNesAnneePassee" & System.Environment.NewLine &
                             "  FROM dbo.V_FAC_FACTURE f" & System.Environment.NewLine &
                             "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & System.Environment.NewLine &
                             "  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & System.Environment.NewLine &
                             "             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & System.Environment.NewLine &
                             "             GROUP BY CdComplCotisation) vol" & System.Environment.NewLine &
                             "  ON vol.CdComplCotisation = c.IdComplCotisation;")

        End Sub

    End Class

End Namespace
