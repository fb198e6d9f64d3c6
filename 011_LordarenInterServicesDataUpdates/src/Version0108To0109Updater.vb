Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Schema step that adds four bit columns to FAC_COMPL_COTISATION and five rows to REF_DIVERS.
    ''' It then rewrites dbo.Action_FAC_COMPL_COTISATION and dbo.V_FAC_FACTURE_COTISATION so both
    ''' carry the new columns. It is sealed and Friend, so any later change to the schema belongs in
    ''' a new step rather than in a subclass of this one.
    ''' </summary>
    Friend NotInheritable Class Version0108To0109Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments and builds its collaborators itself. The worker comes from
        ''' InterServicesDataWorker.NewInstance(). The checker is constructed with New at this
        ''' point, so each updater object hands its base class a checker object of its own. The
        ''' worker, the checker, the starting version 108 and the target version 109 all go straight
        ''' to the BaseSqlServerUpdater constructor, in that order. The constructor queues no SQL
        ''' itself: within this class, every column, row, procedure and view statement is added only
        ''' by FillSqlCommands.
        ''' </summary>
        Public Sub New()
            ' The numbers 108 and 109 match the ones in the class name. Keep the two in step, so
            ' the name keeps telling which schema version this step starts from and which it
            ' leaves behind.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 108, 109)
        End Sub

        ''' <summary>
        ''' The queue order matters. The four columns must be created before the ALTER PROCEDURE.
        ''' SQL Server defers name resolution only for tables that do not exist yet, so an INSERT or
        ''' UPDATE naming a missing column of an existing table fails when the procedure is altered.
        ''' The view comes last and is WITH SCHEMABINDING, which also requires every selected column
        ''' to exist and every object to be named with its schema, as dbo.X. ALTER PROCEDURE and
        ''' ALTER VIEW replace the whole definition. Their text must therefore restate every earlier
        ''' parameter, column and join, and anything left out of them disappears from the procedure
        ''' or view after this step.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' SCH-11 : Ajout de champs dans la FAC_COMPL_COTISATION

            Me.EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecForfaitElevageOcGds", "bit", False, False, "0")
            ' Each of the four columns is created as bit with "0" passed as its last argument. The
            ' procedure names all four explicitly in both INSERT and UPDATE. A value given this
            ' way overrides any column default, including an explicit NULL passed by a caller. So
            ' the "0" only matters for rows already in the table and for inserts that bypass the
            ' procedure.
            Me.EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecPartGdsOC", "bit", False, False, "0")
            ' This column and the other three new ones have to appear in three places in the
            ' procedure: the parameter list, the INSERT column and VALUES lists, and the UPDATE
            ' SET list. They also appear in the view's select list. If a column is renamed here,
            ' all of those places must be renamed in the same step, or the ALTER statements fail.
            Me.EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecPartFmseOC", "bit", False, False, "0")
            ' AvecNewForfaitCvoOC is a separate column from the existing AvecForfaitCvoOC. The
            ' procedure and the view still read and write the older column as well. Both flags
            ' therefore live side by side on each row, and this step copies nothing from one to
            ' the other.
            Me.EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecNewForfaitCvoOC", "bit", False, False, "0")

            ' SCH-11 : Ajout de valeurs à la REF_DIVERS
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','OCFM','Reproducteurs Ovins/Caprins (FMSE)');")
            ' Like the line above, this INSERT runs without checking for an existing
            ' CodeRef/ValRef pair. Running the step a second time on the same database adds the
            ' row again, or fails if REF_DIVERS enforces uniqueness on those columns. The
            ' statement is built as a plain SQL literal. A label containing an apostrophe would
            ' need it doubled ('') to keep the string closed.
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','OCGD','Reproducteurs Ovins/Caprins (Part GDS)');")
            ' This label contains é. The literal has no N prefix, so the character is converted
            ' through the database's default code page before it reaches LibRef. A code page
            ' without é would store a substitute character instead.
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','FIOG','Nb fixe (Forfait élevage Ovins/Caprins - GDS)');")
            ' All ValRef values added by this step are four characters long. The three COMODE rows
            ' above and this one share CodeRef 'COMODE'. They are told apart only by ValRef, so
            ' each ValRef must stay distinct within that code.
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','FIOF','C.V.O Ovins/Caprins - Forfait');")
            ' This row goes under CodeRef 'COSSTY', not 'COMODE'. Its ValRef is only distinct from
            ' other COSSTY values. Reusing a ValRef from the COMODE rows here does not clash with
            ' them.
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSSTY','COOG','Cotisation Ovins/Caprins GDS');")

            ' SCH-11 : Changements dans la proc stockée dbo.Action_FAC_COMPL_COTISATION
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
                               "       @AvecPartCaisseCoupDur bit," & Environment.NewLine &
                               "       @AvecForfaitElevageOcGds bit," & Environment.NewLine &
                               "       @AvecPartGdsOC bit," & Environment.NewLine &
                               "       @AvecPartFmseOC bit," & Environment.NewLine &
                               "       @AvecNewForfaitCvoOC bit" & Environment.NewLine &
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
                               "                    AvecNewForfaitCvoOC)" & Environment.NewLine &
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
                               "                    @AvecNewForfaitCvoOC);" & Environment.NewLine &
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
                               "                AvecForfaitCvoBovins=@AvecForfaitCvoBovins," & Environment.NewLine &
                               "                AvecPartGdsAsdaRech=@AvecPartGdsAsdaRech," & Environment.NewLine &
                               "                AvecPartFMSE=@AvecPartFMSE," & Environment.NewLine &
                               "                AvecPartCaisseCoupDur=@AvecPartCaisseCoupDur," & Environment.NewLine &
                               "                AvecForfaitElevageOcGds=@AvecForfaitElevageOcGds," & Environment.NewLine &
                               "                AvecPartGdsOC=@AvecPartGdsOC," & Environment.NewLine &
                               "                AvecPartFmseOC=@AvecPartFmseOC," & Environment.NewLine &
                               "                AvecNewForfaitCvoOC=@AvecNewForfaitCvoOC" & Environment.NewLine &
                               "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine &
                               Environment.NewLine &
                               "     IF (@MODE='D')" & Environment.NewLine &
                               "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                               "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine &
                               Environment.NewLine &
                               "END")

            ' SCH-11 : Changements dans la vue dbo.V_FAC_FACTURE_COTISATION
            Me.EnqueueWithInfo("ALTER VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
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
                               "         c.AvecForfaitCvoBovins," & Environment.NewLine &
                               "         c.AvecPartGdsAsdaRech," & Environment.NewLine &
                               "         c.AvecPartFMSE," & Environment.NewLine &
                               "         c.AvecPartCaisseCoupDur," & Environment.NewLine &
                               "         c.AvecForfaitElevageOcGds," & Environment.NewLine &
                               "         c.AvecPartGdsOC," & Environment.NewLine &
                               "         c.AvecPartFmseOC," & Environment.NewLine &
                               "         c.AvecNewForfaitCvoOC" & Environment.NewLine &
                               "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
                               "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
                               "  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & Environment.NewLine &
                               "             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                               "             GROUP BY CdComplCotisation) vol" & Environment.NewLine &
                               "  ON vol.CdComplCotisation = c.IdComplCotisation;")
        End Sub

    End Class
End Namespace
