' Defines one schema update step that adds a bit column, NbBovinsArrondi, to
' dbo.FAC_TYPE_COTISATION and rewrites dbo.Action_FAC_TYPE_COTISATION so that the procedure reads
' and writes that column. The constructor hands BaseSqlServerUpdater a new
' InterServicesDataWorker, a new InterServicesDataChecker and the numbers 67 and 68.
' FillSqlCommands is the override where the step places its SQL, through EnqueueCreateColumn and
' EnqueueWithInfo. The two commands depend on each other: the procedure text names the new column,
' so the column command is queued first. Being Friend and NotInheritable, the class can only be
' used inside this assembly and cannot be extended.
Imports GallaTor.Data.SqlServer
Imports GallaTor.Data
Imports Lordaren.InterServices.Data.Updates
Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Database updater from version 0067 to version 0068
    ''' </summary>
    Friend NotInheritable Class Version0067To0068Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' New instance
        ''' </summary>
        Public Sub New()
            ' The pair 67 and 68 is the only value that sets this updater apart in its
            ' constructor. The updater that follows passes 68 and 69, so each step's second number
            ' is the next step's first. Any new step must continue that chain. The worker comes
            ' from the InterServicesDataWorker.NewInstance factory rather than from a constructor.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 67, 68)
        End Sub

        ''' <summary>
        ''' Fills sql commands
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' This call is queued before the procedure change for a reason. SQL Server compiles
            ' ALTER PROCEDURE against the existing table and rejects a column name that the table
            ' does not have. Swapping the two calls would therefore make the procedure command
            ' fail if the commands run in queue order. The column is typed bit, so it can hold
            ' only 0, 1 or NULL. The string "0" is passed as the final argument, after the True
            ' and False flags.
            EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "NbBovinsArrondi", "bit", True, False, "0")

            ' This text is queued as its own command because ALTER PROCEDURE must be the first
            ' statement in its batch. It fails if the procedure does not already exist. @MODE
            ' picks the branch: 'I' inserts one row and returns its new identity through
            ' SCOPE_IDENTITY(), ignoring the @IdTypeCotisation passed in. 'U' overwrites all 24
            ' data columns of the row with that id, and 'D' deletes that row. Any other character
            ' matches no IF and changes nothing. @NbBovinsArrondi has no default, so callers that
            ' omit it now get an error. As decimal(8,2), MinNbBovins and MaxNbBovins go up to
            ' 999999.99, and 12.345 is stored as 12.35.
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
                      "       @NbBovinsArrondi bit" & Environment.NewLine & _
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
                      "                    NbBovinsArrondi)" & Environment.NewLine & _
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
                      "                    @NbBovinsArrondi);" & Environment.NewLine & _
                      "            SET @IdTypeCotisation = SCOPE_IDENTITY();" & Environment.NewLine & _
                      "            END" & Environment.NewLine & _
                      Environment.NewLine & _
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
                      "                NbBovinsArrondi=@NbBovinsArrondi" & Environment.NewLine & _
                      "            WHERE IdTypeCotisation=@IdTypeCotisation;" & Environment.NewLine & _
                      Environment.NewLine & _
                      "     IF (@MODE='D')" & Environment.NewLine & _
                      "            DELETE FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine & _
                      "            WHERE IdTypeCotisation = @IdTypeCotisation;" & Environment.NewLine & _
                      Environment.NewLine & _
                      "END")

        End Sub

    End Class

End Namespace
