' Supplies the SQL statements for the schema step numbered 13 to 14 by overriding FillSqlCommands,
' which queues them through the inherited Enqueue and EnqueueWithInfo calls. New columns go into
' FAC_COMPL_COTISATION and FAC_TYPE_COTISATION, and each table's Action_ procedure is rewritten to
' carry them. Two COMODE rows are added to REF_DIVERS, and the procedure that counts uses of a
' contribution type is rewritten. The queue order matters: every ALTER TABLE comes before the
' procedure that names the new columns, because SQL Server checks column names of existing tables
' when a procedure is altered.
Option Explicit On
Option Strict On

Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Declared Friend and NotInheritable, so the step is visible only inside its assembly and
    ''' cannot be specialised; all its behaviour comes from the constructor arguments and the single
    ''' override.
    ''' </summary>
    Friend NotInheritable Class Version0013To0014Updater
        Inherits BaseSqlServerUpdater

#Region "Constructs & Destructs"

        ''' <summary>
        ''' Takes no arguments, so the step can be created without any caller-supplied state, and
        ''' every dependency is built here.
        ''' </summary>
        Public Sub New()
            ' Hands the base updater a fresh data worker from the shared NewInstance factory, a
            ' new checker object, and the numbers 13 and 14, which match the class name.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 13, 14)
        End Sub

#End Region ' Constructs & Destructs

#Region "Overrides"

        ''' <summary>
        ''' Queues statements in the order they must run against the database; nothing here executes
        ''' SQL itself, and the queue is consumed by the base class. Each ALTER PROCEDURE is queued
        ''' as its own command because SQL Server requires CREATE or ALTER PROCEDURE to be the only
        ''' statement in its batch.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Columns are added as nullable first, because adding a NOT NULL column without a
            ' default fails when the table already holds rows.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AvecRemboursementN98 bit NULL;")
            ' Holds a whole number with up to three digits, so the largest value is 999; it stays
            ' NULL on existing rows and is not backfilled.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD NbTotalN98 decimal(3,0) NULL;")
            ' Also decimal(3,0) and nullable; like the total, it stays NULL on rows that existed
            ' before this step.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD NbRemboursementN98 decimal(3,0) NULL;")
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AvecCvoBovins bit NULL;")
            ' decimal(6,2) holds four digits before the point and two after, so the largest value
            ' is 9999.99.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD UbeVache decimal(6,2) NULL;")
            ' Same precision as UbeVache; both stay nullable and receive no backfill.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD UbeAutreBovins decimal(6,2) NULL;")
            ' Backfills both flags with 0 on every existing row. This must come before the two NOT
            ' NULL changes below, which fail if any row still holds NULL. The four numeric columns
            ' are left NULL.
            Me.Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecRemboursementN98=0, AvecCvoBovins=0;")
            ' Only the two bit flags become NOT NULL, so an insert that passes NULL for either of
            ' them through the procedure will be rejected.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AvecRemboursementN98 bit NOT NULL;")
            ' Runs after the backfill for the same reason as the line above. No default is
            ' defined, so once both flags are NOT NULL the table accepts no row without explicit
            ' values for them.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AvecCvoBovins bit NOT NULL;")
            ' Replaces the whole procedure body, so every existing parameter and column must be
            ' repeated along with the six new ones. The new parameters have no default, so every
            ' caller must now pass all six or SQL Server rejects the call. @MODE picks the action
            ' through three independent IF blocks: 'I' inserts and returns the new identity in
            ' @IdComplCotisation via SCOPE_IDENTITY, 'U' overwrites every column of the row with
            ' that id, and 'D' deletes it. Any other value does nothing.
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
            "       @UbeAutreBovins decimal(6,2)" & Environment.NewLine &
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
            "                    UbeAutreBovins)" & Environment.NewLine &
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
            "                    @UbeAutreBovins);" & Environment.NewLine &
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
            "                UbeAutreBovins=@UbeAutreBovins" & Environment.NewLine &
            "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@MODE='D')" & Environment.NewLine &
            "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
            "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine &
            Environment.NewLine &
            "END")

            ' The same sequence of adding as nullable, backfilling, then setting NOT NULL is
            ' applied to FAC_TYPE_COTISATION, but only the flag becomes mandatory.
            Me.Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ADD AvecRemboursementN98 bit NULL;")
            ' An int that stays nullable after this step; unlike the flag, NULL remains a valid
            ' stored value here.
            Me.Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ADD FranchiseRemboursementN98 int NULL;")
            ' Setting FranchiseRemboursementN98 to NULL keeps the value the ADD already gave it.
            ' The flag gets 0 on every row so that the next ALTER can succeed.
            Me.Enqueue("UPDATE dbo.FAC_TYPE_COTISATION SET AvecRemboursementN98=0, FranchiseRemboursementN98=NULL;")
            ' This succeeds only because every row received 0 just before, and the procedure below
            ' must then always be given a non-NULL @AvecRemboursementN98.
            Me.Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ALTER COLUMN AvecRemboursementN98 bit NOT NULL;")
            ' Rewritten in full, with the two new parameters appended last in the same order as
            ' the new columns; callers must supply both because neither has a default. Mode
            ' handling matches the cotisation procedure: 'I' inserts and returns the identity in
            ' @IdTypeCotisation, 'U' updates by that id, and 'D' deletes. Other modes change
            ' nothing.
            Me.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TYPE_COTISATION" & Environment.NewLine &
            "       @MODE char(1)," & Environment.NewLine &
            "       @IdTypeCotisation int OUTPUT," & Environment.NewLine &
            "       @CdCampagne char(2)," & Environment.NewLine &
            "       @Espece char(2)," & Environment.NewLine &
            "       @CdOrganisme char(5)," & Environment.NewLine &
            "       @CdPrestation int," & Environment.NewLine &
            "       @TauxMinRemiseNotifElectronique int," & Environment.NewLine &
            "       @AvecRemiseNotifElectronique bit," & Environment.NewLine &
            "       @MinNbBovins int," & Environment.NewLine &
            "       @MaxNbBovins int," & Environment.NewLine &
            "       @Libelle varchar(100)," & Environment.NewLine &
            "       @ModeSelection varchar(4)," & Environment.NewLine &
            "       @DepartementSelection varchar(2)," & Environment.NewLine &
            "       @SousTypeCotisation varchar(4)," & Environment.NewLine &
            "       @AvecRemboursementN98 bit," & Environment.NewLine &
            "       @FranchiseRemboursementN98 int" & Environment.NewLine &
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
            "                    FranchiseRemboursementN98)" & Environment.NewLine &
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
            "                    @FranchiseRemboursementN98)" & Environment.NewLine &
            "            SET @IdTypeCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
            "            END" & Environment.NewLine &
            Environment.NewLine &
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
            "                FranchiseRemboursementN98=@FranchiseRemboursementN98" & Environment.NewLine &
            "            WHERE IdTypeCotisation=@IdTypeCotisation;" & Environment.NewLine &
            Environment.NewLine &
            "     IF (@MODE='D')" & Environment.NewLine &
            "            DELETE FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
            "            WHERE IdTypeCotisation = @IdTypeCotisation;" & Environment.NewLine &
            Environment.NewLine &
            "END")

            ' Adds two reference rows under CodeRef 'COMODE' with a NULL Ordre. The insert has no
            ' existence check, so running this step again on the same database would try to add
            ' them a second time.
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','REBO','Remise exceptionnelle boucles N98 (31/12/N-1)',NULL);")
            ' This second COMODE entry shares its CodeRef with the row above and differs from it
            ' only by ValRef 'CVOB'.
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','CVOB','C.V.O Bovins (Année N-1)',NULL);")
            ' Returns a single row whose NbUsed column holds the number of FAC_COMPL_COTISATION
            ' rows plus the number of FAC_BORDEREAU rows whose CdTypeCotisation equals the
            ' argument. COUNT(*) never yields NULL, so an unused type gets 0 rather than NULL. For
            ' example, 3 matching cotisation rows and 2 matching bordereau rows give NbUsed = 5.
            Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getUsed_FAC_TYPE_COTISATION" & Environment.NewLine &
            "       @CdTypeCotisation int" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            Environment.NewLine &
            "  DECLARE @Nb AS int;" & Environment.NewLine &
            Environment.NewLine &
            "  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine &
            "           FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
            "           WHERE CdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine &
            Environment.NewLine &
            "  SET @Nb= @Nb + (SELECT COUNT(*)" & Environment.NewLine &
            "           FROM dbo.FAC_BORDEREAU" & Environment.NewLine &
            "           WHERE CdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine &
            Environment.NewLine &
            "  SELECT @Nb AS NbUsed;" & Environment.NewLine &
            Environment.NewLine &
            "END")
        End Sub

#End Region ' Overrides

    End Class

End Namespace
