Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' All of this upgrade step's work is the list of SQL statements queued by FillSqlCommands. The
    ''' class is NotInheritable, so no subclass can extend that list.
    ''' </summary>
    Friend NotInheritable Class Version0105To0106Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Initializes a new instance of the <see cref="Version0105To0106Updater"/> class.
        ''' </summary>
        Public Sub New()
            ' 105 and 106 bound this step. Every queued statement assumes the structures present
            ' at 105, for instance the two procedures being altered.
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       105,
                       106)
        End Sub

        ''' <summary>
        ''' The new columns must come before the procedure that names them. The reference rows do
        ''' not depend on the rest of the queue.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The three mode rows share CodeRef 'COMODE' and differ by ValRef. These statements
            ' have no existence check, so each run adds the rows again, or fails if the table has
            ' a unique key on these values.
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','SQFM','Moyenne Suivi APCA N-1 (FMSE)');")
            ' The doubled quotes are Visual Basic's escape for one double quote, so the stored
            ' label contains "Coup dur" in double quotes. Inside the SQL text they are ordinary
            ' characters within a single-quoted literal.
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','SQCD','Moyenne Suivi APCA N-1 (Caisse ""Coup dur"")');")
            ' The three labels name the same groupings as the three bit columns queued below
            ' (GDS/ASDA/Recherche, FMSE, Caisse "Coup dur"), but nothing in this step links a
            ' REF_DIVERS row to a column. The slash and parentheses need no escaping inside the
            ' single-quoted SQL literal. A label containing an apostrophe would have to double it,
            ' as in 'l''an', or the INSERT would fail to parse.
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','SQGA','Moyenne Suivi APCA N-1 (GDS/ASDA/Recherche)');")

            ' These three column names must match, letter for letter, the names used in the
            ' procedure text below, which the compiler does not check. They are queued before the
            ' ALTER PROCEDURE because SQL Server rejects a procedure whose INSERT or UPDATE names
            ' a column that an existing table lacks.
            Me.EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecPartGdsAsdaRech", "bit", False, False, "0")
            ' This column is created with the same type and trailing arguments as its two
            ' siblings, so the three new columns are built the same way. The matching procedure
            ' parameter is also declared bit. In the INSERT of Action_FAC_COMPL_COTISATION,
            ' columns and values pair by position, not by name. AvecPartFMSE is second to last in
            ' the column list and @AvecPartFMSE is second to last in VALUES, so the two lists must
            ' be edited together. The verification procedure returns c.* from this table, so its
            ' result set also carries the three new columns.
            Me.EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecPartFMSE", "bit", False, False, "0")
            ' The three column additions do not depend on one another, so their order among
            ' themselves is free; only their place before the ALTER PROCEDURE matters. The altered
            ' procedure declares @AvecPartGdsAsdaRech, @AvecPartFMSE and @AvecPartCaisseCoupDur
            ' with no default values. SQL Server therefore requires every call to supply all
            ' three, even in mode 'D', where they are unused. In mode 'U' the three columns are
            ' overwritten together with every other column for the row matched by
            ' @IdComplCotisation.
            Me.EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecPartCaisseCoupDur", "bit", False, False, "0")

            ' ALTER PROCEDURE must be the only statement in its batch, so each procedure is queued
            ' as a command of its own. ALTER also requires the procedure to exist already, and it
            ' keeps the permissions granted on it.
            Me.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & Environment.NewLine &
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
                               "       @AvecPartCaisseCoupDur bit" & Environment.NewLine &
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
                               "                    AvecPartCaisseCoupDur)" & Environment.NewLine &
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
                               "                    @AvecPartCaisseCoupDur);" & Environment.NewLine &
                               "            SET @IdComplCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
                               "            END" & Environment.NewLine &
                               System.Environment.NewLine &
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
                               "                AvecPartCaisseCoupDur=@AvecPartCaisseCoupDur" & Environment.NewLine &
                               "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine &
                               System.Environment.NewLine &
                               "     IF (@MODE='D')" & Environment.NewLine &
                               "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                               "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

            ' Flags passed as NULL are set to 0, and each flag adds a branch only when it equals
            ' 1, so a call with every flag 0 or NULL returns no rows. The WHERE clause tests each
            ' joined row once, so a contribution that meets several requested branches is not
            ' repeated.
            Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_verif_cotisation_bovine_extraite_SuiviAPCA" & Environment.NewLine &
                               "       @CdTypeCotisation int," & Environment.NewLine &
                               "       @PeriodeSuivi varchar(6)," & Environment.NewLine &
                               "       @CotisOK bit," & Environment.NewLine &
                               "       @CotisMaisCheptVide bit," & Environment.NewLine &
                               "       @CotisCalcDifNb bit," & Environment.NewLine &
                               "       @CotisNoRemiseElec bit," & Environment.NewLine &
                               "       @CotisNoSaisieElec bit" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               System.Environment.NewLine &
                               "     /* Mise à 0 des valeurs nulles */" & Environment.NewLine &
                               "     IF (@CotisOK is NULL) SELECT @CotisOK=0;" & Environment.NewLine &
                               "     IF (@CotisMaisCheptVide is NULL) SELECT @CotisMaisCheptVide=0;" & Environment.NewLine &
                               "     IF (@CotisCalcDifNb is NULL) SELECT @CotisCalcDifNb=0;" & Environment.NewLine &
                               "     IF (@CotisNoRemiseElec is NULL) SELECT @CotisNoRemiseElec=0;" & Environment.NewLine &
                               "     IF (@CotisNoSaisieElec is NULL) SELECT @CotisNoSaisieElec=0;" & Environment.NewLine &
                               System.Environment.NewLine &
                               "     DECLARE @TauxMinRemiseElec decimal(5,2);" & Environment.NewLine &
                               "     SET @TauxMinRemiseElec = (SELECT TauxMinRemiseNotifElectronique" & Environment.NewLine &
                               "                               FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                               "                               WHERE IdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine &
                               "     SET @TauxMinRemiseElec = (ISNULL(@TauxMinRemiseElec,0)/100);" & Environment.NewLine &
                               System.Environment.NewLine &
                               "     DECLARE @AvecArrondi bit;" & Environment.NewLine &
                               "     SET @AvecArrondi = (SELECT NbBovinsArrondi" & Environment.NewLine &
                               "                         FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                               "                         WHERE IdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine &
                               System.Environment.NewLine &
                               "     WITH" & Environment.NewLine &
                               "     tmpCotExtraite /* Recherche des cotisations extraites et non mises en facturation */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT *" & Environment.NewLine &
                               "         FROM dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
                               "         WHERE ((CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
                               "                AND" & Environment.NewLine &
                               "                (DtMiseEnFact is Null)" & Environment.NewLine &
                               "               )" & Environment.NewLine &
                               "        )," & Environment.NewLine &
                               "     tmpAvecEffectifSQ /* Rajout de l'effectif SuiviQualité à @PeriodeSuivi */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT tmpCotExtraite.*," & Environment.NewLine &
                               "                effSQ.NbBovinsCalcule," & Environment.NewLine &
                               "                effSQ.NbBovinsCalculeArrondi" & Environment.NewLine &
                               "         FROM (" & Environment.NewLine &
                               "               SELECT Cheptel," & Environment.NewLine &
                               "                      Valeur AS NbBovinsCalcule," & Environment.NewLine &
                               "                      ROUND(Valeur, 0) AS NbBovinsCalculeArrondi" & Environment.NewLine &
                               "               FROM EDE.belterex.QVAE" & Environment.NewLine &
                               "               WHERE ((Periode=@PeriodeSuivi)" & Environment.NewLine &
                               "                       AND" & Environment.NewLine &
                               "                      (Critere='TBE003')" & Environment.NewLine &
                               "                     )" & Environment.NewLine &
                               "              ) AS effSQ" & Environment.NewLine &
                               "         RIGHT JOIN tmpCotExtraite" & Environment.NewLine &
                               "         ON (tmpCotExtraite.NumeroTiers = effSQ.Cheptel)" & Environment.NewLine &
                               "        )," & Environment.NewLine &
                               "     tmpAvecEffectifDtJour /* Rajout de l'effectif à la date du jour */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT tmpAvecEffectifSQ.*," & Environment.NewLine &
                               "                eff.NbBovinsDtJour" & Environment.NewLine &
                               "         FROM (" & Environment.NewLine &
                               "               SELECT Cheptel," & Environment.NewLine &
                               "                      Count(Bovin) AS NbBovinsDtJour" & Environment.NewLine &
                               "               FROM EDE.belterex.MVT" & Environment.NewLine &
                               "               WHERE TDsortie Is Null" & Environment.NewLine &
                               "               GROUP BY Cheptel" & Environment.NewLine &
                               "              ) AS eff" & Environment.NewLine &
                               "         RIGHT JOIN tmpAvecEffectifSQ" & Environment.NewLine &
                               "         ON (tmpAvecEffectifSQ.NumeroTiers = eff.Cheptel)" & Environment.NewLine &
                               "        )" & Environment.NewLine &
                               System.Environment.NewLine &
                               "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                               "     SELECT c.*," & Environment.NewLine &
                               "            res.NbBovinsCalcule," & Environment.NewLine &
                               "            res.NbBovinsCalculeArrondi," & Environment.NewLine &
                               "            res.NbBovinsDtJour," & Environment.NewLine &
                               "            res.TauxNotifElectronique" & Environment.NewLine &
                               "     FROM tmpAvecEffectifDtJour res" & Environment.NewLine &
                               "     INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                               "     ON (res.CdComplCotisation=c.IdComplCotisation)" & Environment.NewLine &
                               "     WHERE (((@CotisOK=1) AND (@AvecArrondi=0) AND (res.NbBovins=res.NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
                               "            OR" & Environment.NewLine &
                               "            ((@CotisOK=1) AND (@AvecArrondi=1) AND (res.NbBovins=res.NbBovinsCalculeArrondi) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
                               "            OR" & Environment.NewLine &
                               "            ((@CotisMaisCheptVide=1) AND (res.NbBovinsDtJour is NULL))" & Environment.NewLine &
                               "            OR" & Environment.NewLine &
                               "            ((@CotisCalcDifNb=1) AND (@AvecArrondi=0) AND (res.NbBovins<>res.NbBovinsCalcule))" & Environment.NewLine &
                               "            OR" & Environment.NewLine &
                               "            ((@CotisCalcDifNb=1) AND (@AvecArrondi=1) AND (res.NbBovins<>res.NbBovinsCalculeArrondi))" & Environment.NewLine &
                               "            OR" & Environment.NewLine &
                               "            ((@CotisNoRemiseElec=1) AND (res.TauxNotifElectronique>0) AND (res.TauxNotifElectronique < @TauxMinRemiseElec))" & Environment.NewLine &
                               "            OR" & Environment.NewLine &
                               "            ((@CotisNoSaisieElec=1) AND ((res.NbMvtElectronique=0) OR (res.NbMvtElectronique IS NULL)) AND (res.AvecAboNotifElec=1))" & Environment.NewLine &
                               "           )" & Environment.NewLine &
                               "     ORDER BY NumeroTiers ASC;" & Environment.NewLine &
                               System.Environment.NewLine &
                               "END")
        End Sub

    End Class

End Namespace
