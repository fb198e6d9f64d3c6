' Adds three columns to dbo.FAC_TYPE_COTISATION, then rewrites dbo.Action_FAC_TYPE_COTISATION so
' that it reads and writes them, forming the upgrade step keyed by 104 and 105. The constructor
' hands a data worker, a checker and the two numbers to BaseSqlServerUpdater, which calls
' FillSqlCommands to gather the statements. The rewritten procedure is the single entry point for
' insert, update and delete on that table, chosen by a one-character mode. It reports the new
' identity through an OUTPUT parameter after an insert.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Friend and NotInheritable, reached only through the BaseSqlServerUpdater contract inside
    ''' this assembly.
    ''' </summary>
    Friend NotInheritable Class Version0104To0105Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Same construction pattern as the 103-to-104 step: a fresh worker, a new checker and the
        ''' pair 104, 105, which must stay in step with the class name and with the step that ends
        ''' at 104.
        ''' </summary>
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance,
                           New InterServicesDataChecker,
                           104,
                           105)
        End Sub

        ''' <summary>
        ''' Statement order matters. The three column calls come before the ALTER PROCEDURE because
        ''' its INSERT and UPDATE name the new columns. SQL Server checks the columns of an existing
        ''' table when it compiles a procedure, so altering first would fail with an invalid column
        ''' name.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' ForcerDateValeur is a bit column and receives the same trailing arguments as
            ' UseDtMiseFact, ending with the literal "0".
            MyBase.EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "ForcerDateValeur", "bit", False, False, "0")
            ' DateValeurForcee is a datetime column and, unlike the two bit flags, is added
            ' without the second False and the "0" literal.
            MyBase.EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "DateValeurForcee", "datetime", False)
            ' The last of the three columns the procedure below depends on; adding a further
            ' column for the procedure means adding its call here as well, ahead of the ALTER.
            MyBase.EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "UseDtMiseFact", "bit", False, False, "0")

            ' Mode 'I' inserts every parameter except @IdTypeCotisation, then sets that OUTPUT to
            ' SCOPE_IDENTITY(), which inserts made by triggers cannot change. Mode 'U' overwrites
            ' every column for the matching id, so a caller changing one field must still pass all
            ' the others, because NULL is written as given. Mode 'D' deletes by id. For 'U' and
            ' 'D', an id with no row changes nothing and raises no error. Any other mode runs no
            ' branch. The parameter list, INSERT list, VALUES list and SET list all name the same
            ' 32 data columns in the same order.
            MyBase.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TYPE_COTISATION" & Environment.NewLine &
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
"       @UseDtMiseFact bit" & Environment.NewLine &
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
"                    UseDtMiseFact)" & Environment.NewLine &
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
"                    @UseDtMiseFact);" & Environment.NewLine &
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
"                CodeBarreVersion=@CodeBarreVersion," & Environment.NewLine &
"                TitreArticleFacultatif=@TitreArticleFacultatif," & Environment.NewLine &
"                CdTypeCotisTrfAtm=@CdTypeCotisTrfAtm," & Environment.NewLine &
"                CdOrganismePrest=@CdOrganismePrest," & Environment.NewLine &
"                ForcerDateValeur=@ForcerDateValeur," & Environment.NewLine &
"                DateValeurForcee=@DateValeurForcee," & Environment.NewLine &
"                UseDtMiseFact=@UseDtMiseFact" & Environment.NewLine &
"            WHERE IdTypeCotisation=@IdTypeCotisation;" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
"            WHERE IdTypeCotisation = @IdTypeCotisation;" & Environment.NewLine & Environment.NewLine &
"END")

        End Sub

    End Class

End Namespace
