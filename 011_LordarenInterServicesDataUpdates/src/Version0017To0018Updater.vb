' Moves the InterServices SQL Server schema across the step numbered 17 to 18. It does this by
' supplying an ordered series of SQL statements through FillSqlCommands to the inherited
' BaseSqlServerUpdater. The class keeps no state of its own: the constructor hands the base a new
' InterServicesDataWorker instance, a new InterServicesDataChecker and the two step numbers, and
' the override only queues text. Each of the two table changes is followed by an ALTER PROCEDURE
' for the procedure that writes that table, so the table shape and the procedure move together.
' Once this step has run, every caller of Action_FAC_COMPL_COTISATION must pass the new last
' parameter.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' All execution logic comes from BaseSqlServerUpdater. This class only contributes its
    ''' constructor arguments and the SQL text. Changing how or when the statements run therefore
    ''' means changing the base, not this class. It is Friend and NotInheritable, so it is visible
    ''' only inside its own assembly and cannot be specialised further. To create a later step, copy
    ''' the class and change both the name and the numbers; do not derive from it.
    ''' </summary>
    Friend NotInheritable Class Version0017To0018Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"
        ''' <summary>
        ''' The constructor takes no arguments, so the updater can be built with New alone. Each
        ''' instance gets its own worker from InterServicesDataWorker.NewInstance() and its own
        ''' checker, so two updater objects share nothing through these fields. Any setting the base
        ''' needs has to arrive through these four arguments, because this class exposes no other
        ''' way to supply it.
        ''' </summary>
        Public Sub New()
            ' The two numbers passed here are the same pair that the class name carries. When this
            ' class is copied for a new step, change the name and these two arguments together.
            ' Otherwise the class name and the step numbers held by the base will disagree, and
            ' anyone reading the name will look at the wrong step.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 17, 18)
        End Sub
#End Region

#Region "Traitement"
        ''' <summary>
        ''' This override fills the base's list of statements; it runs no SQL itself. Statements are
        ''' handed over one per call and in program order, and that order matters. The column is
        ''' made nullable before the procedure that may write NULL into it is replaced. The new
        ''' cotisation column is added, filled and tightened to NOT NULL before the procedure that
        ''' writes it is altered. Each ALTER PROCEDURE text is passed as its own call because SQL
        ''' Server requires CREATE or ALTER PROCEDURE to be the first statement of its batch.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            '***********************************************************
            ' Le champ Interlocuteur.DenominationPersonne accepte désormais NULL
            '***********************************************************
            Enqueue("ALTER TABLE dbo.FAC_INTERLOCUTEUR ALTER COLUMN DenominationPersonne varchar(100) NULL;")

            '***********************************************************
            ' Modification de la procédure sp_action_interlocuteur pour prendre en compte ces modifications
            '***********************************************************
            Enqueue("ALTER TABLE dbo.FAC_INTERLOCUTEUR ALTER COLUMN DenominationPersonne varchar(100) NULL;")
            ' @MODE selects the action. 'I' inserts a row built from all parameters. 'U'
            ' overwrites every non-key column of the row whose IdInterlocuteur matches. 'D'
            ' deletes that row. Any other value passes all three IF blocks untouched and changes
            ' nothing. No parameter has a default, so a caller must pass every one of them, even
            ' for 'D', where only @IdInterlocuteur is read. Now that the column is nullable, NULL
            ' for @DenominationPersonne succeeds, and a 'U' with NULL clears a stored name. A 'U'
            ' or 'D' whose id matches no row affects zero rows and raises no error.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_INTERLOCUTEUR" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdInterlocuteur varchar(10)," & Environment.NewLine &
                            "       @DenominationPersonne varchar(100)," & Environment.NewLine &
                            "       @DenominationOrganisme varchar(100)," & Environment.NewLine &
                            "       @Adresse1 varchar(100)," & Environment.NewLine &
                            "       @Adresse2 varchar(100)," & Environment.NewLine &
                            "       @CPostal varchar(5)," & Environment.NewLine &
                            "       @Ville varchar(50)," & Environment.NewLine &
                            "       @Telephone varchar(20)," & Environment.NewLine &
                            "       @Fax varchar(20)," & Environment.NewLine &
                            "       @Mail varchar(30)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_INTERLOCUTEUR" & Environment.NewLine &
                            "                   (IdInterlocuteur," & Environment.NewLine &
                            "                    DenominationPersonne," & Environment.NewLine &
                            "                    DenominationOrganisme," & Environment.NewLine &
                            "                    Adresse1," & Environment.NewLine &
                            "                    Adresse2," & Environment.NewLine &
                            "                    CPostal," & Environment.NewLine &
                            "                    Ville," & Environment.NewLine &
                            "                    Telephone," & Environment.NewLine &
                            "                    Fax," & Environment.NewLine &
                            "                    Mail)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@IdInterlocuteur," & Environment.NewLine &
                            "                    @DenominationPersonne," & Environment.NewLine &
                            "                    @DenominationOrganisme," & Environment.NewLine &
                            "                    @Adresse1," & Environment.NewLine &
                            "                    @Adresse2," & Environment.NewLine &
                            "                    @CPostal," & Environment.NewLine &
                            "                    @Ville," & Environment.NewLine &
                            "                    @Telephone," & Environment.NewLine &
                            "                    @Fax," & Environment.NewLine &
                            "                    @Mail);" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_INTERLOCUTEUR" & Environment.NewLine &
                            "            SET DenominationPersonne=@DenominationPersonne," & Environment.NewLine &
                            "                DenominationOrganisme=@DenominationOrganisme," & Environment.NewLine &
                            "                Adresse1=@Adresse1," & Environment.NewLine &
                            "                Adresse2=@Adresse2," & Environment.NewLine &
                            "                CPostal=@CPostal," & Environment.NewLine &
                            "                Ville=@Ville," & Environment.NewLine &
                            "                Telephone=@Telephone," & Environment.NewLine &
                            "                Fax=@Fax," & Environment.NewLine &
                            "                Mail=@Mail" & Environment.NewLine &
                            "            WHERE (IdInterlocuteur=@IdInterlocuteur);" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_INTERLOCUTEUR" & Environment.NewLine &
                            "            WHERE (IdInterlocuteur=@IdInterlocuteur);" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            '***********************************************************
            ' FAC_COMPL_COTISATION : Ajout du champ cotisation sur le nombre de bovins
            '***********************************************************
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AvecIpgSurNbBovins bit NULL;")
            ' The column was just added as nullable, so every existing row holds NULL. This first
            ' pass sets every row to 0, which leaves no NULL before the column is made NOT NULL.
            ' The statement names the new column, so the ADD must have run in an earlier batch.
            ' SQL Server compiles a whole batch before executing it and would not find the column
            ' otherwise, so putting the ADD and this UPDATE in one string would fail.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecIpgSurNbBovins=0;")
            ' This second pass overrides the blanket 0 for a subset of rows: a row ends as 1 only
            ' when CdOrganisme differs from 'GDS67' and AvecForfaitIpg is 0. For example,
            ' CdOrganisme 'ABC01' with AvecForfaitIpg 0 becomes 1. 'GDS67' with AvecForfaitIpg 0
            ' stays 0, and 'ABC01' with AvecForfaitIpg 1 stays 0. Comparisons with NULL are
            ' unknown in SQL, so a row whose CdOrganisme or AvecForfaitIpg is NULL also keeps its
            ' 0. Swapping this with the previous UPDATE would let the blanket 0 erase these 1
            ' values.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecIpgSurNbBovins=1 WHERE CdOrganisme<>'GDS67' AND AvecForfaitIpg=0;")
            ' This statement succeeds only because the two UPDATEs left no NULL in the column. No
            ' default constraint is added, so from now on any INSERT into FAC_COMPL_COTISATION
            ' that omits AvecIpgSurNbBovins or passes NULL for it fails. That is why the procedure
            ' below takes @AvecIpgSurNbBovins as a required parameter and writes it in both 'I'
            ' and 'U'. In that procedure @IdComplCotisation is OUTPUT. 'I' ignores its incoming
            ' value and sets it to SCOPE_IDENTITY() after the insert. 'U' and 'D' use it as the
            ' row key.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AvecIpgSurNbBovins bit NOT NULL;")

            '***********************************************************
            ' Modification de la procédure pour tenir compte de cet ajout
            '***********************************************************
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & Environment.NewLine &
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
                            "       @AvecForfaitIpg bit," & Environment.NewLine &
                            "       @AvecIpgSurNbBovins bit" & Environment.NewLine &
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
                            "                    AvecForfaitIpg," & Environment.NewLine &
                            "                    AvecIpgSurNbBovins)" & Environment.NewLine &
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
                            "                    @AvecForfaitIpg," & Environment.NewLine &
                            "                    @AvecIpgSurNbBovins);" & Environment.NewLine &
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
                            "                AvecForfaitIpg=@AvecForfaitIpg," & Environment.NewLine &
                            "                AvecIpgSurNbBovins=@AvecIpgSurNbBovins" & Environment.NewLine &
                            "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                            "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub
#End Region

    End Class
End Namespace
