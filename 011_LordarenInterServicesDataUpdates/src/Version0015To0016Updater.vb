Option Explicit On
Option Strict On

Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Raises the schema from version 15 to 16 by adding the AvecForfaitIpg flag to
    ''' FAC_COMPL_COTISATION and to its action procedure.
    ''' </summary>
    Friend NotInheritable Class Version0015To0016Updater
        Inherits BaseSqlServerUpdater

#Region "Constructs & Destructs"

        ''' <summary>
        ''' 15 and 16 are the schema version this step starts from and the one it leaves.
        ''' </summary>
        Public Sub New()
            ' The worker comes from InterServicesDataWorker.NewInstance, and a new
            ' InterServicesDataChecker is built for each updater object. Both are handed to the
            ' base class together with the start and end versions, so this constructor needs no
            ' fields of its own.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 15, 16)
        End Sub

#End Region ' Constructs & Destructs

#Region "Overrides"

        ''' <summary>
        ''' The column is added as nullable so the ALTER works on a table that already has rows. It
        ''' cannot be made NOT NULL until the backfill below has run.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The four commands are queued in the order they depend on each other: add the column,
            ' backfill it, tighten it to NOT NULL, then redefine the procedure that writes it. ADD
            ' fails in SQL Server if the column already exists, so this step cannot be re-applied
            ' to a table that already has AvecForfaitIpg. ALTER PROCEDURE must be the only
            ' statement in its batch, which is one reason it is queued as a separate command. A
            ' bit column stores 1 for true and 0 for false, so the backfill below marks every
            ' existing row as false.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AvecForfaitIpg bit NULL;")
            ' Every existing row gets 0. Leaving any NULL would make the NOT NULL change below
            ' fail.
            Me.Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecForfaitIpg=0;")
            ' From here on the column rejects NULL, so every insert and update through the
            ' procedure must supply a value.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AvecForfaitIpg bit NOT NULL;")
            ' The column must exist before this runs, because SQL Server rejects a procedure whose
            ' INSERT or UPDATE names a column the table lacks. ALTER PROCEDURE replaces the whole
            ' definition, so all existing parameters are repeated in the same order, with
            ' @AvecForfaitIpg added last. Dropping or reordering one would break callers that pass
            ' parameters by position. The new parameter has no default, so every caller must now
            ' pass it, and passing NULL makes the INSERT or UPDATE fail on the NOT NULL column.
            ' Behaviour by mode is unchanged. 'I' inserts and returns SCOPE_IDENTITY() through
            ' @IdComplCotisation. 'U' overwrites every column of the matching row. 'D' deletes it.
            ' Any other mode does nothing.
            Me.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & Environment.NewLine &
            "       @MODE char(1)," & Environment.NewLine &
            "       @IdComplCotisation int OUTPUT," & Environment.NewLine &
            "       @CpTiers char(2)," & Environment.NewLine &
            "       @NumTiers char(8)," & Environment.NewLine &
            "       @TypeTiers int," & Environment.NewLine &
            "       @CdAnnee char(2)," & Environment.NewLine &
            "       @CdOrganisme char(5)," & Environment.NewLine &
            "       @CdTypeCotisation int," & Environment.NewLine &
            "       @TypeFacture char(1)," & Environment.NewLine &
            "       @DtCreation datetime," & Environment.NewLine &
            "       @Commentaire varchar(255)," & Environment.NewLine &
            "       @Categorie varchar(4)," & Environment.NewLine &
            "       @AdhEstElevage bit," & Environment.NewLine &
            "       @SectCL varchar(3)," & Environment.NewLine &
            "       @DtEditLivreBovin datetime," & Environment.NewLine &
            "       @NbBovins smallint," & Environment.NewLine &
            "       @NbPages tinyint," & Environment.NewLine &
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
            "       @AvecForfaitIpg bit" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "     IF (@MODE='I')" & Environment.NewLine &
            "            BEGIN" & Environment.NewLine &
            "            INSERT INTO dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
            "                   (CpTiers," & Environment.NewLine &
            "                    NumTiers," & Environment.NewLine &
            "                    TypeTiers," & Environment.NewLine &
            "                    CdAnnee," & Environment.NewLine &
            "                    CdOrganisme," & Environment.NewLine &
            "                    CdTypeCotisation," & Environment.NewLine &
            "                    TypeFacture," & Environment.NewLine &
            "                    DtCreation," & Environment.NewLine &
            "                    Commentaire," & Environment.NewLine &
            "                    Categorie," & Environment.NewLine &
            "                    AdhEstElevage," & Environment.NewLine &
            "                    SectCL," & Environment.NewLine &
            "                    DtEditLivreBovin," & Environment.NewLine &
            "                    NbBovins," & Environment.NewLine &
            "                    NbPages," & Environment.NewLine &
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
            "                    AvecForfaitIpg)" & Environment.NewLine &
            "            VALUES" & Environment.NewLine &
            "                   (@CpTiers," & Environment.NewLine &
            "                    @NumTiers," & Environment.NewLine &
            "                    @TypeTiers," & Environment.NewLine &
            "                    @CdAnnee," & Environment.NewLine &
            "                    @CdOrganisme," & Environment.NewLine &
            "                    @CdTypeCotisation," & Environment.NewLine &
            "                    @TypeFacture," & Environment.NewLine &
            "                    @DtCreation," & Environment.NewLine &
            "                    @Commentaire," & Environment.NewLine &
            "                    @Categorie," & Environment.NewLine &
            "                    @AdhEstElevage," & Environment.NewLine &
            "                    @SectCL," & Environment.NewLine &
            "                    @DtEditLivreBovin," & Environment.NewLine &
            "                    @NbBovins," & Environment.NewLine &
            "                    @NbPages," & Environment.NewLine &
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
            "                    @AvecForfaitIpg);" & Environment.NewLine &
            "            SET @IdComplCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
            "            END" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@MODE='U')" & Environment.NewLine &
            "            UPDATE dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
            "            SET CpTiers=@CpTiers," & Environment.NewLine &
            "                NumTiers=@NumTiers," & Environment.NewLine &
            "                TypeTiers=@TypeTiers," & Environment.NewLine &
            "                CdAnnee=@CdAnnee," & Environment.NewLine &
            "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
            "                CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
            "                TypeFacture=@TypeFacture," & Environment.NewLine &
            "                DtCreation=@DtCreation," & Environment.NewLine &
            "                Commentaire=@Commentaire," & Environment.NewLine &
            "                Categorie=@Categorie," & Environment.NewLine &
            "                AdhEstElevage=@AdhEstElevage," & Environment.NewLine &
            "                SectCL=@SectCL," & Environment.NewLine &
            "                DtEditLivreBovin=@DtEditLivreBovin," & Environment.NewLine &
            "                NbBovins=@NbBovins," & Environment.NewLine &
            "                NbPages=@NbPages," & Environment.NewLine &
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
            "                AvecForfaitIpg=@AvecForfaitIpg" & Environment.NewLine &
            "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@MODE='D')" & Environment.NewLine &
            "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
            "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine &
            Environment.NewLine &
            "END")
        End Sub

#End Region ' Overrides

    End Class

End Namespace
