Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Imports Lordaren.Core.Database

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Classe de mise à jour de la base de données Version 128 vers 129
    ''' </summary>
    Friend NotInheritable Class Version0128To0129Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Builds the step for the base updater from a fresh worker returned by
        ''' InterServicesDataWorker.NewInstance() and a new InterServicesDataChecker. The class
        ''' keeps no fields of its own, so everything it needs is handed to BaseSqlServerUpdater
        ''' here. The statements are not built in the constructor; they are queued later by the
        ''' FillSqlCommands override. Because the class is Friend and NotInheritable, it can only be
        ''' used inside its own assembly and cannot be specialised further.
        ''' </summary>
        Public Sub New()
            ' Source and target schema versions for this step; only the statements between 128 and
            ' 129 belong in this class.
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       128, 129)
        End Sub

        ''' <summary>
        ''' Statements here depend on one another. The two Maj_ calls queue the columns, the save
        ''' procedures and the view change that the new procedure reads, so they come first, and the
        ''' REF_DIVERS insert and the procedure follow.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Adds the flag to fee types. The procedure created below filters on the complement
            ' table's AvecFactMouvements through the view, not on this column.
            Maj_FAC_TYPE_COTISATION()
            ' This call must stay before the CREATE PROCEDURE below. It adds the complement
            ' columns and alters V_FAC_FACTURE_COTISATION, and the new procedure reads
            ' AvecFactMouvements from that view.
            Maj_FAC_COMPL_COTISATION()

            '------------------------------------------------------------------------------------------------------------------------
            ' VERSION 5.16.1.0
            '------------------------------------------------------------------------------------------------------------------------

            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','SMVT','Mouvements saisis par l''EDE (Année N-1)',NULL);")

            ' Creates the filtering procedure. Null flags are first set to 0, then five chained
            ' CTEs narrow the view's rows for @CdTypeCotisation that have no DtMiseEnFact. Each
            ' Test flag at 0 lets every row through. At 1, its Avec flag picks which side is kept:
            ' for example, @TestFactAnnule=1 with @AvecFactAnnule=0 keeps only rows whose
            ' DtAnnulation is null. The paper and electronic tests check IS NULL, so a count of 0
            ' still counts as present. The semicolon after the last IF is needed because a CTE's
            ' WITH must follow a terminated statement. Results are complement rows (c.*) ordered
            ' by NumeroTiers.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_verif_cotisation_bovine_extraite_MvtBovins" & Environment.NewLine &
                            "       @CdTypeCotisation int," & Environment.NewLine &
                            "       @TestFactAnnule bit," & Environment.NewLine &
                            "       @AvecFactAnnule bit," & Environment.NewLine &
                            "       @TestFactMvt bit," & Environment.NewLine &
                            "       @AvecFactMvt bit," & Environment.NewLine &
                            "       @TestMvtPapier bit," & Environment.NewLine &
                            "       @AvecMvtPapier bit," & Environment.NewLine &
                            "       @TestMvtElec bit," & Environment.NewLine &
                            "       @AvecMvtElec bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine & Environment.NewLine &
                            "     /* Mise à 0 des valeurs nulles */" & Environment.NewLine &
                            "     IF (@TestFactAnnule IS NULL) SELECT @TestFactAnnule=0;" & Environment.NewLine &
                            "     IF (@AvecFactAnnule IS NULL) SELECT @AvecFactAnnule=0;" & Environment.NewLine &
                            "     IF (@TestFactMvt IS NULL) SELECT @TestFactMvt=0;" & Environment.NewLine &
                            "     IF (@AvecFactMvt IS NULL) SELECT @AvecFactMvt=0;" & Environment.NewLine &
                            "     IF (@TestMvtPapier IS NULL) SELECT @TestMvtPapier=0;" & Environment.NewLine &
                            "     IF (@AvecMvtPapier IS NULL) SELECT @AvecMvtPapier=0;" & Environment.NewLine &
                            "     IF (@TestMvtElec IS NULL) SELECT @TestMvtElec=0;" & Environment.NewLine &
                            "     IF (@AvecMvtElec IS NULL) SELECT @AvecMvtElec=0;" & Environment.NewLine & Environment.NewLine &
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
                            "     tmpCotAnnule /* Filtrage sur critère : Annulation de la cotisation */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmpCotExtraite" & Environment.NewLine &
                            "         WHERE ((@TestFactAnnule=0)" & Environment.NewLine &
                            "                OR" & Environment.NewLine &
                            "                 ((@TestFactAnnule=1)" & Environment.NewLine &
                            "                  AND" & Environment.NewLine &
                            "                  (((@AvecFactAnnule=0) AND (DtAnnulation IS NULL))" & Environment.NewLine &
                            "                    OR" & Environment.NewLine &
                            "                   ((@AvecFactAnnule=1) AND (DtAnnulation IS NOT NULL)))" & Environment.NewLine &
                            "                 )" & Environment.NewLine &
                            "                )" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmpCotFactMvt /* Filtrage sur critère : Facturation des mouvements */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmpCotAnnule" & Environment.NewLine &
                            "         WHERE ((@TestFactMvt=0)" & Environment.NewLine &
                            "                OR" & Environment.NewLine &
                            "                (@TestFactMvt=1 AND AvecFactMouvements=@AvecFactMvt)" & Environment.NewLine &
                            "                )" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmpCotMvtPapier /* Filtrage sur critère : Présence de mouvement papier */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmpCotFactMvt" & Environment.NewLine &
                            "         WHERE ((@TestMvtPapier=0)" & Environment.NewLine &
                            "                OR" & Environment.NewLine &
                            "                 ((@TestMvtPapier=1)" & Environment.NewLine &
                            "                  AND" & Environment.NewLine &
                            "                  (((@AvecMvtPapier=0) AND (NbMvtPapier IS NULL))" & Environment.NewLine &
                            "                    OR" & Environment.NewLine &
                            "                   ((@AvecMvtPapier=1) AND (NbMvtPapier IS NOT NULL)))" & Environment.NewLine &
                            "                 )" & Environment.NewLine &
                            "                )" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmpCotMvtElec /* Filtrage sur critère : Présence de mouvement electronique */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmpCotMvtPapier" & Environment.NewLine &
                            "         WHERE ((@TestMvtElec=0)" & Environment.NewLine &
                            "                OR" & Environment.NewLine &
                            "                 ((@TestMvtElec=1)" & Environment.NewLine &
                            "                  AND" & Environment.NewLine &
                            "                  (((@AvecMvtElec=0) AND (NbMvtElectronique IS NULL))" & Environment.NewLine &
                            "                    OR" & Environment.NewLine &
                            "                   ((@AvecMvtElec=1) AND (NbMvtElectronique IS NOT NULL)))" & Environment.NewLine &
                            "                 )" & Environment.NewLine &
                            "                )" & Environment.NewLine &
                            "        )" & Environment.NewLine & Environment.NewLine & Environment.NewLine &
                            "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                            "     SELECT c.*" & Environment.NewLine &
                            "     FROM tmpCotMvtElec res" & Environment.NewLine &
                            "     INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                            "     ON (res.CdComplCotisation = c.IdComplCotisation)" & Environment.NewLine &
                            "     ORDER BY c.NumeroTiers ASC;" & Environment.NewLine & Environment.NewLine &
                            "END")

        End Sub

        ''' <summary>
        ''' Queues the fee-type changes: the new flag column, then the save procedure that reads and
        ''' writes it.
        ''' </summary>
        Private Sub Maj_FAC_TYPE_COTISATION()

            ' Must be queued before the ALTER PROCEDURE below, which inserts and updates this
            ' column.
            EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "AvecFactMouvements", "bit", False, False, "0")

            ' Redefines the whole save procedure, so every earlier parameter is repeated.
            ' @AvecFactMouvements is appended without a default, which makes it mandatory for
            ' every caller. @MODE selects the action: 'I' inserts one row and returns its new key
            ' through @IdTypeCotisation via SCOPE_IDENTITY(), 'U' overwrites every column of the
            ' row with that key, and 'D' deletes it. Any other value leaves the table unchanged.
            ' An update or delete on an unknown key affects no row and raises no error. The INSERT
            ' column list and the VALUES list are matched by position, so a new column must be
            ' added at the same place in both.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TYPE_COTISATION" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdTypeCotisation int OUTPUT," & Environment.NewLine &
                            "       @CdCampagne char(2)," & Environment.NewLine &
                            "       @Espece char(2)," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdPrestation int," & Environment.NewLine &
                            "       @TauxMinRemiseNotifElectronique int," & Environment.NewLine &
                            "       @AvecRemiseNotifElectronique bit," & Environment.NewLine &
                            "       @MinNbBovins decimal(8,2)," & Environment.NewLine &
                            "       @MaxNbBovins decimal(8,2)," & Environment.NewLine &
                            "       @Libelle varchar(100)," & Environment.NewLine &
                            "       @ModeSelection varchar(4)," & Environment.NewLine &
                            "       @DepartementSelection varchar(2)," & Environment.NewLine &
                            "       @SousTypeCotisation varchar(4)," & Environment.NewLine &
                            "       @AvecRemboursementN98 bit," & Environment.NewLine &
                            "       @FranchiseRemboursementN98 int," & Environment.NewLine &
                            "       @DtRechActifOC datetime," & Environment.NewLine &
                            "       @OnlyActifsDtJour bit," & Environment.NewLine &
                            "       @AvecForfaitNotifElec bit," & Environment.NewLine &
                            "       @AvecCotisationCPB bit," & Environment.NewLine &
                            "       @AvecDocCircOC bit," & Environment.NewLine &
                            "       @AvecForfaitElevageVolaille bit," & Environment.NewLine &
                            "       @AvecDetailVolaille bit," & Environment.NewLine &
                            "       @AvecFactBouclesN10 bit," & Environment.NewLine &
                            "       @AvecFactBouclesR2Elec bit," & Environment.NewLine &
                            "       @NbBovinsArrondi bit," & Environment.NewLine &
                            "       @AvecArticleFacultatif bit," & Environment.NewLine &
                            "       @CodeBarreVersion int," & Environment.NewLine &
                            "       @TitreArticleFacultatif varchar(30)," & Environment.NewLine &
                            "       @CdTypeCotisTrfAtm int," & Environment.NewLine &
                            "       @CdOrganismePrest char(5)," & Environment.NewLine &
                            "       @ForcerDateValeur bit," & Environment.NewLine &
                            "       @DateValeurForcee datetime," & Environment.NewLine &
                            "       @UseDtMiseFact bit," & Environment.NewLine &
                            "       @AvecCaisseCoupDurVolaille bit," & Environment.NewLine &
                            "       @AvecFactMouvements bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                            "                   (CdCampagne," & Environment.NewLine &
                            "                    Espece," & Environment.NewLine &
                            "                    CdOrganisme," & Environment.NewLine &
                            "                    CdPrestation," & Environment.NewLine &
                            "                    TauxMinRemiseNotifElectronique," & Environment.NewLine &
                            "                    AvecRemiseNotifElectronique," & Environment.NewLine &
                            "                    MinNbBovins," & Environment.NewLine &
                            "                    MaxNbBovins," & Environment.NewLine &
                            "                    Libelle," & Environment.NewLine &
                            "                    ModeSelection," & Environment.NewLine &
                            "                    DepartementSelection," & Environment.NewLine &
                            "                    SousTypeCotisation," & Environment.NewLine &
                            "                    AvecRemboursementN98," & Environment.NewLine &
                            "                    FranchiseRemboursementN98," & Environment.NewLine &
                            "                    DtRechActifOC," & Environment.NewLine &
                            "                    OnlyActifsDtJour," & Environment.NewLine &
                            "                    AvecForfaitNotifElec," & Environment.NewLine &
                            "                    AvecCotisationCPB," & Environment.NewLine &
                            "                    AvecDocCircOC," & Environment.NewLine &
                            "                    AvecForfaitElevageVolaille," & Environment.NewLine &
                            "                    AvecDetailVolaille," & Environment.NewLine &
                            "                    AvecFactBouclesN10," & Environment.NewLine &
                            "                    AvecFactBouclesR2Elec," & Environment.NewLine &
                            "                    NbBovinsArrondi," & Environment.NewLine &
                            "                    AvecArticleFacultatif," & Environment.NewLine &
                            "                    CodeBarreVersion," & Environment.NewLine &
                            "                    TitreArticleFacultatif," & Environment.NewLine &
                            "                    CdTypeCotisTrfAtm," & Environment.NewLine &
                            "                    CdOrganismePrest," & Environment.NewLine &
                            "                    ForcerDateValeur," & Environment.NewLine &
                            "                    DateValeurForcee," & Environment.NewLine &
                            "                    UseDtMiseFact," & Environment.NewLine &
                            "                    AvecCaisseCoupDurVolaille," & Environment.NewLine &
                            "                    AvecFactMouvements)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CdCampagne," & Environment.NewLine &
                            "                    @Espece," & Environment.NewLine &
                            "                    @CdOrganisme," & Environment.NewLine &
                            "                    @CdPrestation," & Environment.NewLine &
                            "                    @TauxMinRemiseNotifElectronique," & Environment.NewLine &
                            "                    @AvecRemiseNotifElectronique," & Environment.NewLine &
                            "                    @MinNbBovins," & Environment.NewLine &
                            "                    @MaxNbBovins," & Environment.NewLine &
                            "                    @Libelle," & Environment.NewLine &
                            "                    @ModeSelection," & Environment.NewLine &
                            "                    @DepartementSelection," & Environment.NewLine &
                            "                    @SousTypeCotisation," & Environment.NewLine &
                            "                    @AvecRemboursementN98," & Environment.NewLine &
                            "                    @FranchiseRemboursementN98," & Environment.NewLine &
                            "                    @DtRechActifOC," & Environment.NewLine &
                            "                    @OnlyActifsDtJour," & Environment.NewLine &
                            "                    @AvecForfaitNotifElec," & Environment.NewLine &
                            "                    @AvecCotisationCPB," & Environment.NewLine &
                            "                    @AvecDocCircOC," & Environment.NewLine &
                            "                    @AvecForfaitElevageVolaille," & Environment.NewLine &
                            "                    @AvecDetailVolaille," & Environment.NewLine &
                            "                    @AvecFactBouclesN10," & Environment.NewLine &
                            "                    @AvecFactBouclesR2Elec," & Environment.NewLine &
                            "                    @NbBovinsArrondi," & Environment.NewLine &
                            "                    @AvecArticleFacultatif," & Environment.NewLine &
                            "                    @CodeBarreVersion," & Environment.NewLine &
                            "                    @TitreArticleFacultatif," & Environment.NewLine &
                            "                    @CdTypeCotisTrfAtm," & Environment.NewLine &
                            "                    @CdOrganismePrest," & Environment.NewLine &
                            "                    @ForcerDateValeur," & Environment.NewLine &
                            "                    @DateValeurForcee," & Environment.NewLine &
                            "                    @UseDtMiseFact," & Environment.NewLine &
                            "                    @AvecCaisseCoupDurVolaille," & Environment.NewLine &
                            "                    @AvecFactMouvements);" & Environment.NewLine &
                            "            SET @IdTypeCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
                            "     " & vbTab & vbTab & "END" & Environment.NewLine & Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                            "            SET CdCampagne=@CdCampagne," & Environment.NewLine &
                            "                Espece=@Espece," & Environment.NewLine &
                            "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                CdPrestation=@CdPrestation," & Environment.NewLine &
                            "                TauxMinRemiseNotifElectronique=@TauxMinRemiseNotifElectronique," & Environment.NewLine &
                            "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine &
                            "                MinNbBovins=@MinNbBovins," & Environment.NewLine &
                            "                MaxNbBovins=@MaxNbBovins," & Environment.NewLine &
                            "                Libelle=@Libelle," & Environment.NewLine &
                            "                ModeSelection=@ModeSelection," & Environment.NewLine &
                            "                DepartementSelection=@DepartementSelection," & Environment.NewLine &
                            "                SousTypeCotisation=@SousTypeCotisation," & Environment.NewLine &
                            "                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine &
                            "                FranchiseRemboursementN98=@FranchiseRemboursementN98," & Environment.NewLine &
                            "                DtRechActifOC=@DtRechActifOC," & Environment.NewLine &
                            "                OnlyActifsDtJour=@OnlyActifsDtJour," & Environment.NewLine &
                            "                AvecForfaitNotifElec=@AvecForfaitNotifElec," & Environment.NewLine &
                            "                AvecCotisationCPB=@AvecCotisationCPB," & Environment.NewLine &
                            "                AvecDocCircOC=@AvecDocCircOC," & Environment.NewLine &
                            "                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille," & Environment.NewLine &
                            "                AvecDetailVolaille=@AvecDetailVolaille," & Environment.NewLine &
                            "                AvecFactBouclesN10=@AvecFactBouclesN10," & Environment.NewLine &
                            "                AvecFactBouclesR2Elec=@AvecFactBouclesR2Elec," & Environment.NewLine &
                            "                NbBovinsArrondi=@NbBovinsArrondi," & Environment.NewLine &
                            "                AvecArticleFacultatif=@AvecArticleFacultatif," & Environment.NewLine &
                            "                CodeBarreVersion=@CodeBarreVersion," & Environment.NewLine &
                            "                TitreArticleFacultatif=@TitreArticleFacultatif," & Environment.NewLine &
                            "                CdTypeCotisTrfAtm=@CdTypeCotisTrfAtm," & Environment.NewLine &
                            "                CdOrganismePrest=@CdOrganismePrest," & Environment.NewLine &
                            "                ForcerDateValeur=@ForcerDateValeur," & Environment.NewLine &
                            "                DateValeurForcee=@DateValeurForcee," & Environment.NewLine &
                            "                UseDtMiseFact=@UseDtMiseFact," & Environment.NewLine &
                            "                AvecCaisseCoupDurVolaille=@AvecCaisseCoupDurVolaille," & Environment.NewLine &
                            "                AvecFactMouvements=@AvecFactMouvements" & Environment.NewLine &
                            "            WHERE IdTypeCotisation=@IdTypeCotisation;" & Environment.NewLine & Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                            "            WHERE IdTypeCotisation = @IdTypeCotisation;" & Environment.NewLine & Environment.NewLine &
                            "END")

        End Sub

        ''' <summary>
        ''' Queues the complement-table changes in dependency order: columns first, then the save
        ''' procedure and the view, which both name those columns.
        ''' </summary>
        Private Sub Maj_FAC_COMPL_COTISATION()

            ' Queued before the ALTER PROCEDURE and ALTER VIEW below, both of which name this
            ' column. Adding a column is allowed even though the schema-bound view already
            ' references FAC_COMPL_COTISATION, because only changes to columns the view already
            ' uses are blocked.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "AvecFactMouvements", "bit", False, False, "0")
            ' Same ordering rule as the column above. The value is only stored and passed through
            ' by the save procedure and the view; nothing here computes or checks it.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "DtMinAboNotifBovin", "datetime", False)

            ' Follows the same 'I'/'U'/'D' pattern as the fee-type procedure, now carrying
            ' @AvecFactMouvements and @DtMinAboNotifBovin as the last two parameters. Neither has
            ' a default, so callers must supply both. DtCreation takes no parameter: the insert
            ' stamps it with GETDATE() and the update list omits it, so it keeps the time the row
            ' was created. @IdComplCotisation is the key for 'U' and 'D', and on 'I' it is the
            ' output that receives the new identity. Columns are paired by position between the
            ' INSERT list and VALUES, so any new column must go in both lists and in the SET list
            ' below.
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
                            "       @AvecPartAsdaVerteJaune bit," & Environment.NewLine &
                            "       @AvecCaisseCoupDurVolaille bit," & Environment.NewLine &
                            "       @NbCaisseCoupDurVolaille decimal(9,3)," & Environment.NewLine &
                            "       @AvecFactMouvements bit," & Environment.NewLine &
                            "       @DtMinAboNotifBovin datetime" & Environment.NewLine &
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
                            "                    AvecPartAsdaVerteJaune," & Environment.NewLine &
                            "                    AvecCaisseCoupDurVolaille," & Environment.NewLine &
                            "                    NbCaisseCoupDurVolaille," & Environment.NewLine &
                            "                    AvecFactMouvements," & Environment.NewLine &
                            "                    DtMinAboNotifBovin)" & Environment.NewLine &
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
                            "                    @AvecPartAsdaVerteJaune," & Environment.NewLine &
                            "                    @AvecCaisseCoupDurVolaille," & Environment.NewLine &
                            "                    @NbCaisseCoupDurVolaille," & Environment.NewLine &
                            "                    @AvecFactMouvements," & Environment.NewLine &
                            "                    @DtMinAboNotifBovin);" & Environment.NewLine &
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
                            "                AvecPartAsdaVerteJaune=@AvecPartAsdaVerteJaune," & Environment.NewLine &
                            "                AvecCaisseCoupDurVolaille=@AvecCaisseCoupDurVolaille," & Environment.NewLine &
                            "                NbCaisseCoupDurVolaille=@NbCaisseCoupDurVolaille," & Environment.NewLine &
                            "                AvecFactMouvements=@AvecFactMouvements," & Environment.NewLine &
                            "                DtMinAboNotifBovin=@DtMinAboNotifBovin" & Environment.NewLine &
                            "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine & Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                            "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine & Environment.NewLine &
                            "END")

            ' Redefines the schema-bound view in full and appends c.AvecFactMouvements and
            ' c.DtMinAboNotifBovin, the columns the new procedure filters on. SCHEMABINDING
            ' requires two-part names and forbids SELECT *, which is why every column is spelled
            ' out. The INNER JOIN drops V_FAC_FACTURE rows that have no complement row. The LEFT
            ' JOIN counts FAC_COMPL_COTISATION_VOLAILLES rows per complement and gives 0 when
            ' there are none. TauxNotifElectronique avoids dividing by zero: NbMvtPapier=3 and
            ' NbMvtElectronique=1 give 1/4 = 0.25, and both null give 0. The decimal(5,0)
            ' conversions raise an overflow error for a count above 99999.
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
                            "         c.AvecForfaitCvoBovins," & Environment.NewLine &
                            "         c.AvecPartGdsAsdaRech," & Environment.NewLine &
                            "         c.AvecPartFMSE," & Environment.NewLine &
                            "         c.AvecPartCaisseCoupDur," & Environment.NewLine &
                            "         c.AvecForfaitElevageOcGds," & Environment.NewLine &
                            "         c.AvecPartGdsOC," & Environment.NewLine &
                            "         c.AvecPartFmseOC," & Environment.NewLine &
                            "         c.AvecNewForfaitCvoOC," & Environment.NewLine &
                            "         c.OvinsLaitNesAnneePassee," & Environment.NewLine &
                            "         c.OvinsViandeNesAnneePassee," & Environment.NewLine &
                            "         c.CaprinsLaitNesAnneePassee," & Environment.NewLine &
                            "         c.CaprinsViandeNesAnneePassee," & Environment.NewLine &
                            "         c.AvecCvoOvinsCaprins," & Environment.NewLine &
                            "         c.AvecCaisseCoupDurVolaille," & Environment.NewLine &
                            "         c.NbCaisseCoupDurVolaille," & Environment.NewLine &
                            "         c.AvecFactMouvements," & Environment.NewLine &
                            "         c.DtMinAboNotifBovin" & Environment.NewLine &
                            "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
                            "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
                            "  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & Environment.NewLine &
                            "             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                            "             GROUP BY CdComplCotisation) vol" & Environment.NewLine &
                            "  ON vol.CdComplCotisation = c.IdComplCotisation;")

        End Sub

    End Class

End Namespace
