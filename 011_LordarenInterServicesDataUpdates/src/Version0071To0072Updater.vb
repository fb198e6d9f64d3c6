' Queues the SQL that takes the InterServices database from schema version 71 to 72, split into
' two private helpers that FillSqlCommands calls in turn. Maj_FacTypeCotisArticle adds a bit
' column to FAC_TYPE_COTIS_ARTICLES and rewrites that table's Action procedure.
' Maj_FacTypeCotisation adds a bit column and an int column to FAC_TYPE_COTISATION and rewrites
' its Action procedure. Within each helper, the column additions are queued ahead of the procedure
' that refers to them. Neither rewritten procedure refers to the other table.
Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Has no fields of its own; like the 69-to-70 and 70-to-71 updaters, it only queues SQL.
    ''' </summary>
    Friend NotInheritable Class Version0071To0072Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        Public Sub New()
            ' Covers 71 to 72, picking up where Version0070To0071Updater leaves off. The worker
            ' and the checker are built the same way as in the other updaters.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 71, 72)
        End Sub

        ''' <summary>
        ''' Delegates to one helper per table, and each helper queues its column change followed by
        ''' its procedure rewrite. As a result, all the statements for FAC_TYPE_COTIS_ARTICLES are
        ''' queued before those for FAC_TYPE_COTISATION.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            '1. Table FAC_TYPE_COTIS_ARTICLES : Gestion du flag Facultatif
            '------------------------------------------------------------
            Maj_FacTypeCotisArticle()

            '2. Table FAC_TYPE_COTISATION : gestion de la version du code barre utilise
            '--------------------------------------------------------------------------
            Maj_FacTypeCotisation()

        End Sub

        ''' <summary>
        ''' Adds the Facultatif flag to FAC_TYPE_COTIS_ARTICLES and makes
        ''' Action_FAC_TYPE_COTIS_ARTICLES read and write it. The two enqueues must stay in this
        ''' order, because the procedure body names Facultatif, which has to exist when SQL Server
        ''' compiles it.
        ''' </summary>
        Private Sub Maj_FacTypeCotisArticle()

            ' Same argument shape as IsIpgOvins in the 69-to-70 updater: a bit column with the
            ' text "0" in the last slot.
            EnqueueCreateColumn("dbo", "FAC_TYPE_COTIS_ARTICLES", "Facultatif", "bit", True, False, "0")
            ' Dispatches on @MODE. 'I' inserts a row and returns the new key through
            ' @IdTypeCotisationArticle from SCOPE_IDENTITY(), 'U' overwrites all five data columns
            ' of the row with that key, 'D' deletes it, and any other value does nothing.
            ' @Facultatif has no default, so any caller that omits it gets a missing-parameter
            ' error. @QuantiteFixe is decimal(9, 3), so a value such as 1.2345 is rounded to 1.235
            ' on the way in.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TYPE_COTIS_ARTICLES" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdTypeCotisationArticle int OUTPUT," & Environment.NewLine &
                "       @CdTypeCotisation int," & Environment.NewLine &
                "       @ModeDecompte varchar(4)," & Environment.NewLine &
                "       @CdTarifArticle int," & Environment.NewLine &
                "       @QuantiteFixe decimal(9, 3)," & Environment.NewLine &
                "       @Facultatif bit" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            BEGIN" & Environment.NewLine &
                "            INSERT INTO dbo.FAC_TYPE_COTIS_ARTICLES" & Environment.NewLine &
                "                   (CdTypeCotisation," & Environment.NewLine &
                "                    ModeDecompte," & Environment.NewLine &
                "                    CdTarifArticle," & Environment.NewLine &
                "                    QuantiteFixe," & Environment.NewLine &
                "                    Facultatif)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@CdTypeCotisation," & Environment.NewLine &
                "                    @ModeDecompte," & Environment.NewLine &
                "                    @CdTarifArticle," & Environment.NewLine &
                "                    @QuantiteFixe," & Environment.NewLine &
                "                    @Facultatif);" & Environment.NewLine &
                "            SET @IdTypeCotisationArticle = SCOPE_IDENTITY();" & Environment.NewLine &
                "            END" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.FAC_TYPE_COTIS_ARTICLES" & Environment.NewLine &
                "            SET CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
                "                ModeDecompte=@ModeDecompte," & Environment.NewLine &
                "                CdTarifArticle=@CdTarifArticle," & Environment.NewLine &
                "                QuantiteFixe=@QuantiteFixe," & Environment.NewLine &
                "                Facultatif=@Facultatif" & Environment.NewLine &
                "            WHERE IdTypeCotisationArticle=@IdTypeCotisationArticle;" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_TYPE_COTIS_ARTICLES" & Environment.NewLine &
                "            WHERE IdTypeCotisationArticle = @IdTypeCotisationArticle;" & Environment.NewLine & Environment.NewLine &
                "END")

        End Sub

        ''' <summary>
        ''' Adds AvecArticleFacultatif and CodeBarreVersion to FAC_TYPE_COTISATION, then replaces
        ''' Action_FAC_TYPE_COTISATION so both take part in insert and update. The columns are
        ''' queued first because the procedure names them.
        ''' </summary>
        Private Sub Maj_FacTypeCotisation()

            ' A bit column with "0" in the last argument, the same form used for Facultatif on the
            ' article table.
            EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "AvecArticleFacultatif", "bit", True, False, "0")
            ' CodeBarreVersion is int, not bit, and gets the text "-1" where the bit columns get
            ' "0". The procedure below accepts any int for it and does no range check.
            EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "CodeBarreVersion", "int", True, False, "-1")
            ' The insert branch lists every column in the same order as the parameter block,
            ' ending with the two new ones, and returns the key through @IdTypeCotisation. The
            ' update branch overwrites all those columns for that key, so a caller changing one
            ' flag must resend the current values of all the others. No parameter has a default,
            ' so every caller must pass @AvecArticleFacultatif and @CodeBarreVersion. @MinNbBovins
            ' and @MaxNbBovins are decimal(8,2), so 12.345 is stored as 12.35.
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
                "       @CodeBarreVersion int" & Environment.NewLine &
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
                "                    CodeBarreVersion)" & Environment.NewLine &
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
                "                    @CodeBarreVersion);" & Environment.NewLine &
                "            SET @IdTypeCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
                "            END" & Environment.NewLine & Environment.NewLine &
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
                "                CodeBarreVersion=@CodeBarreVersion" & Environment.NewLine &
                "            WHERE IdTypeCotisation=@IdTypeCotisation;" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                "            WHERE IdTypeCotisation = @IdTypeCotisation;" & Environment.NewLine & Environment.NewLine &
                "END")

        End Sub

    End Class

End Namespace
