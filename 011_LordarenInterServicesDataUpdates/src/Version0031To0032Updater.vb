Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports Microsoft.Data.SqlClient

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Upgrade step that adds NumDetenteur to invoices, orders and contribution supplements, redefines
''' their Action_ procedures to carry it, and fills it on existing rows. Statements are queued in
''' call order, so each ALTER TABLE comes before the procedure that names the new column and before
''' any UPDATE that writes to it.
''' </summary>
Friend NotInheritable Class Version0031To0032Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Takes no arguments, so every instance queues the same statements. The first argument is a
    ''' worker from InterServicesDataWorker.NewInstance, and the second is a new
    ''' InterServicesDataChecker. Nothing else in this class sets up state. FillSqlCommands and the
    ''' Maj_ methods only read DatabaseWorker and call Enqueue or EnqueueWithInfo. Changing 31 or 32
    ''' changes which database version this step is tied to. The statements it queues stay the same.
    ''' </summary>
    Public Sub New()
        ' New worker and checker instances for this step. 31 and 32 match the versions in the
        ' class name.
        MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker, 31, 32)
    End Sub

    ''' <summary>
    ''' The three schema steps must stay ahead of Maj_NumDetenteur. Its UPDATE statements write
    ''' NumDetenteur, which exists only once the ALTER TABLE statements queued before them have run.
    ''' The three schema steps do not depend on each other.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        ' Ajout du champ NumDetenteur
        Maj_Facture()
        ' Orders and supplements get the column too, because Maj_NumDetenteur follows each
        ' invoice's CdCommande and CdComplCotisation links into these tables.
        Maj_Commande()
        ' In this order the queue holds six statements before any fill statement: the FAC_FACTURE
        ' column and procedure, then the FAC_CDE_COMMANDE pair, then the FAC_COMPL_COTISATION
        ' pair. The pairs may be reordered among themselves. Inside each method, though, the ALTER
        ' TABLE has to stay ahead of its ALTER PROCEDURE, because each procedure's INSERT and
        ' UPDATE name the new NumDetenteur column of its table. Dropping one of these calls would
        ' leave Maj_NumDetenteur queuing UPDATE statements for a column that was never added.
        Maj_Cotisation()

        ' Remplissage du champ NumDetenteur
        Maj_NumDetenteur()
    End Sub

    Private Sub Maj_Facture()
        ' Existing invoices get NULL here, and only Maj_NumDetenteur fills them. The width of 12
        ' must stay the same as the @NumDetenteur parameter in all three procedures and as the
        ' values written by the fill step.
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD NumDetenteur varchar(12) NULL;")
        ' ALTER PROCEDURE replaces the whole body, so this text must repeat every earlier
        ' parameter and column. It fails if dbo.Action_FAC_FACTURE does not exist yet. @MODE 'I'
        ' inserts and returns the new key in @IdFacture through SCOPE_IDENTITY. 'U' rewrites the
        ' row with that IdFacture, 'D' deletes it, and any other value does nothing. DtCreation
        ' comes from GETDATE on insert and is not in the SET list, so updates keep it. Because 'U'
        ' also sets NumDetenteur, an update that passes NULL clears a filled number. Adding a
        ' column means editing four lists: parameters, insert columns, insert values and SET.
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_FACTURE" & Environment.NewLine &
                        "       @MODE char(1)," & Environment.NewLine &
                        "       @IdFacture int OUTPUT," & Environment.NewLine &
                        "       @TypeTiers int," & Environment.NewLine &
                        "       @CpTiers char(2)," & Environment.NewLine &
                        "       @NumTiers char(8)," & Environment.NewLine &
                        "       @Annee char(2)," & Environment.NewLine &
                        "       @NumOrdre smallint," & Environment.NewLine &
                        "       @Civilite varchar(4)," & Environment.NewLine &
                        "       @Nom varchar(30)," & Environment.NewLine &
                        "       @Adresse varchar(30)," & Environment.NewLine &
                        "       @Adresse2 varchar(30)," & Environment.NewLine &
                        "       @CodePostal char(5)," & Environment.NewLine &
                        "       @Ville varchar(30)," & Environment.NewLine &
                        "       @CdOrganisme char(5)," & Environment.NewLine &
                        "       @UserCreation varchar(10)," & Environment.NewLine &
                        "       @OrigineCreation char(1)," & Environment.NewLine &
                        "       @DtMiseEnFact datetime," & Environment.NewLine &
                        "       @CdDemandeFact int," & Environment.NewLine &
                        "       @DtLimitePaiement datetime," & Environment.NewLine &
                        "       @DtTitre datetime," & Environment.NewLine &
                        "       @NumTitre smallint," & Environment.NewLine &
                        "       @AnneeTitre varchar(2)," & Environment.NewLine &
                        "       @Annule bit," & Environment.NewLine &
                        "       @DtAnnulation datetime," & Environment.NewLine &
                        "       @MotifAnnulation varchar(50)," & Environment.NewLine &
                        "       @UserAnnulation varchar(10)," & Environment.NewLine &
                        "       @SectCL varchar(3)," & Environment.NewLine &
                        "       @CdComplCotisation int," & Environment.NewLine &
                        "       @TypeFacture char(1)," & Environment.NewLine &
                        "       @CdCommande int," & Environment.NewLine &
                        "       @CdPrestation int," & Environment.NewLine &
                        "       @CdLotPaiements int," & Environment.NewLine &
                        "       @OrdreLotPaiements smallint," & Environment.NewLine &
                        "       @MoisCL varchar(6)," & Environment.NewLine &
                        "       @Observations varchar(255)," & Environment.NewLine &
                        "       @DtValeur datetime," & Environment.NewLine &
                        "       @Statut varchar(2)," & Environment.NewLine &
                        "       @BrutHT decimal(8,2)," & Environment.NewLine &
                        "       @BrutTVA decimal(8,2)," & Environment.NewLine &
                        "       @BrutTTC decimal(8,2)," & Environment.NewLine &
                        "       @RemiseHT decimal(8,2)," & Environment.NewLine &
                        "       @RemiseTVA decimal(8,2)," & Environment.NewLine &
                        "       @RemiseTTC decimal(8,2)," & Environment.NewLine &
                        "       @NetHT decimal(8,2)," & Environment.NewLine &
                        "       @NetTVA decimal(8,2)," & Environment.NewLine &
                        "       @NetTTC decimal(8,2)," & Environment.NewLine &
                        "       @TotalPaye decimal(8,2)," & Environment.NewLine &
                        "       @ResteAPayer decimal(8,2)," & Environment.NewLine &
                        "       @NbArticles int," & Environment.NewLine &
                        "       @NbPaiements int," & Environment.NewLine &
                        "       @DerniereDatePaiement datetime," & Environment.NewLine &
                        "       @DtRealisationPrestation datetime," & Environment.NewLine &
                        "       @NumDetenteur varchar(12)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     IF (@MODE='I')" & Environment.NewLine &
                        "            BEGIN" & Environment.NewLine &
                        "            INSERT INTO dbo.FAC_FACTURE" & Environment.NewLine &
                        "                   (TypeTiers," & Environment.NewLine &
                        "                    CpTiers," & Environment.NewLine &
                        "                    NumTiers," & Environment.NewLine &
                        "                    Annee," & Environment.NewLine &
                        "                    NumOrdre," & Environment.NewLine &
                        "                    Civilite," & Environment.NewLine &
                        "                    Nom," & Environment.NewLine &
                        "                    Adresse," & Environment.NewLine &
                        "                    Adresse2," & Environment.NewLine &
                        "                    CodePostal," & Environment.NewLine &
                        "                    Ville," & Environment.NewLine &
                        "                    CdOrganisme," & Environment.NewLine &
                        "                    DtCreation," & Environment.NewLine &
                        "                    UserCreation," & Environment.NewLine &
                        "                    OrigineCreation," & Environment.NewLine &
                        "                    DtMiseEnFact," & Environment.NewLine &
                        "                    CdDemandeFact," & Environment.NewLine &
                        "                    DtLimitePaiement," & Environment.NewLine &
                        "                    DtTitre," & Environment.NewLine &
                        "                    NumTitre," & Environment.NewLine &
                        "                    AnneeTitre," & Environment.NewLine &
                        "                    Annule," & Environment.NewLine &
                        "                    DtAnnulation," & Environment.NewLine &
                        "                    MotifAnnulation," & Environment.NewLine &
                        "                    UserAnnulation," & Environment.NewLine &
                        "                    SectCL," & Environment.NewLine &
                        "                    CdComplCotisation," & Environment.NewLine &
                        "                    TypeFacture," & Environment.NewLine &
                        "                    CdCommande," & Environment.NewLine &
                        "                    CdPrestation," & Environment.NewLine &
                        "                    CdLotPaiements," & Environment.NewLine &
                        "                    OrdreLotPaiements," & Environment.NewLine &
                        "                    MoisCL," & Environment.NewLine &
                        "                    Observations," & Environment.NewLine &
                        "                    DtValeur," & Environment.NewLine &
                        "                    Statut," & Environment.NewLine &
                        "                    BrutHT," & Environment.NewLine &
                        "                    BrutTVA," & Environment.NewLine &
                        "                    BrutTTC," & Environment.NewLine &
                        "                    RemiseHT," & Environment.NewLine &
                        "                    RemiseTVA," & Environment.NewLine &
                        "                    RemiseTTC," & Environment.NewLine &
                        "                    NetHT," & Environment.NewLine &
                        "                    NetTVA," & Environment.NewLine &
                        "                    NetTTC," & Environment.NewLine &
                        "                    TotalPaye," & Environment.NewLine &
                        "                    ResteAPayer," & Environment.NewLine &
                        "                    NbArticles," & Environment.NewLine &
                        "                    NbPaiements," & Environment.NewLine &
                        "                    DerniereDatePaiement," & Environment.NewLine &
                        "                    DtRealisationPrestation," & Environment.NewLine &
                        "                    NumDetenteur)" & Environment.NewLine &
                        "            VALUES" & Environment.NewLine &
                        "                   (@TypeTiers," & Environment.NewLine &
                        "                    @CpTiers," & Environment.NewLine &
                        "                    @NumTiers," & Environment.NewLine &
                        "                    @Annee," & Environment.NewLine &
                        "                    @NumOrdre," & Environment.NewLine &
                        "                    @Civilite," & Environment.NewLine &
                        "                    @Nom," & Environment.NewLine &
                        "                    @Adresse," & Environment.NewLine &
                        "                    @Adresse2," & Environment.NewLine &
                        "                    @CodePostal," & Environment.NewLine &
                        "                    @Ville," & Environment.NewLine &
                        "                    @CdOrganisme," & Environment.NewLine &
                        "                    GETDATE()," & Environment.NewLine &
                        "                    @UserCreation," & Environment.NewLine &
                        "                    @OrigineCreation," & Environment.NewLine &
                        "                    @DtMiseEnFact," & Environment.NewLine &
                        "                    @CdDemandeFact," & Environment.NewLine &
                        "                    @DtLimitePaiement," & Environment.NewLine &
                        "                    @DtTitre," & Environment.NewLine &
                        "                    @NumTitre," & Environment.NewLine &
                        "                    @AnneeTitre," & Environment.NewLine &
                        "                    @Annule," & Environment.NewLine &
                        "                    @DtAnnulation," & Environment.NewLine &
                        "                    @MotifAnnulation," & Environment.NewLine &
                        "                    @UserAnnulation," & Environment.NewLine &
                        "                    @SectCL," & Environment.NewLine &
                        "                    @CdComplCotisation," & Environment.NewLine &
                        "                    @TypeFacture," & Environment.NewLine &
                        "                    @CdCommande," & Environment.NewLine &
                        "                    @CdPrestation," & Environment.NewLine &
                        "                    @CdLotPaiements," & Environment.NewLine &
                        "                    @OrdreLotPaiements," & Environment.NewLine &
                        "                    @MoisCL," & Environment.NewLine &
                        "                    @Observations," & Environment.NewLine &
                        "                    @DtValeur," & Environment.NewLine &
                        "                    @Statut," & Environment.NewLine &
                        "                    @BrutHT," & Environment.NewLine &
                        "                    @BrutTVA," & Environment.NewLine &
                        "                    @BrutTTC," & Environment.NewLine &
                        "                    @RemiseHT," & Environment.NewLine &
                        "                    @RemiseTVA," & Environment.NewLine &
                        "                    @RemiseTTC," & Environment.NewLine &
                        "                    @NetHT," & Environment.NewLine &
                        "                    @NetTVA," & Environment.NewLine &
                        "                    @NetTTC," & Environment.NewLine &
                        "                    @TotalPaye," & Environment.NewLine &
                        "                    @ResteAPayer," & Environment.NewLine &
                        "                    @NbArticles," & Environment.NewLine &
                        "                    @NbPaiements," & Environment.NewLine &
                        "                    @DerniereDatePaiement," & Environment.NewLine &
                        "                    @DtRealisationPrestation," & Environment.NewLine &
                        "                    @NumDetenteur);" & Environment.NewLine &
                        "            SET @IdFacture = SCOPE_IDENTITY();" & Environment.NewLine &
                        "            END" & Environment.NewLine &
                        Environment.NewLine &
                        "     IF (@MODE='U')" & Environment.NewLine &
                        "            UPDATE dbo.FAC_FACTURE" & Environment.NewLine &
                        "            SET TypeTiers=@TypeTiers," & Environment.NewLine &
                        "                CpTiers=@CpTiers," & Environment.NewLine &
                        "                NumTiers=@NumTiers," & Environment.NewLine &
                        "                Annee=@Annee," & Environment.NewLine &
                        "                NumOrdre=@NumOrdre," & Environment.NewLine &
                        "                Civilite=@Civilite," & Environment.NewLine &
                        "                Nom=@Nom," & Environment.NewLine &
                        "                Adresse=@Adresse," & Environment.NewLine &
                        "                Adresse2=@Adresse2," & Environment.NewLine &
                        "                CodePostal=@CodePostal," & Environment.NewLine &
                        "                Ville=@Ville," & Environment.NewLine &
                        "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                        "                DtMiseEnFact=@DtMiseEnFact," & Environment.NewLine &
                        "                CdDemandeFact=@CdDemandeFact," & Environment.NewLine &
                        "                DtLimitePaiement=@DtLimitePaiement," & Environment.NewLine &
                        "                DtTitre=@DtTitre," & Environment.NewLine &
                        "                NumTitre=@NumTitre," & Environment.NewLine &
                        "                AnneeTitre=@AnneeTitre," & Environment.NewLine &
                        "                Annule=@Annule," & Environment.NewLine &
                        "                DtAnnulation=@DtAnnulation," & Environment.NewLine &
                        "                MotifAnnulation=@MotifAnnulation," & Environment.NewLine &
                        "                UserAnnulation=@UserAnnulation," & Environment.NewLine &
                        "                SectCL=@SectCL," & Environment.NewLine &
                        "                CdComplCotisation=@CdComplCotisation," & Environment.NewLine &
                        "                TypeFacture=@TypeFacture," & Environment.NewLine &
                        "                CdCommande=@CdCommande," & Environment.NewLine &
                        "                CdPrestation=@CdPrestation," & Environment.NewLine &
                        "                CdLotPaiements=@CdLotPaiements," & Environment.NewLine &
                        "                OrdreLotPaiements=@OrdreLotPaiements," & Environment.NewLine &
                        "                MoisCL=@MoisCL," & Environment.NewLine &
                        "                Observations=@Observations," & Environment.NewLine &
                        "                DtValeur=@DtValeur," & Environment.NewLine &
                        "                Statut=@Statut," & Environment.NewLine &
                        "                BrutHT=@BrutHT," & Environment.NewLine &
                        "                BrutTVA=@BrutTVA," & Environment.NewLine &
                        "                BrutTTC=@BrutTTC," & Environment.NewLine &
                        "                RemiseHT=@RemiseHT," & Environment.NewLine &
                        "                RemiseTVA=@RemiseTVA," & Environment.NewLine &
                        "                RemiseTTC=@RemiseTTC," & Environment.NewLine &
                        "                NetHT=@NetHT," & Environment.NewLine &
                        "                NetTVA=@NetTVA," & Environment.NewLine &
                        "                NetTTC=@NetTTC," & Environment.NewLine &
                        "                TotalPaye=@TotalPaye," & Environment.NewLine &
                        "                ResteAPayer=@ResteAPayer," & Environment.NewLine &
                        "                NbArticles=@NbArticles," & Environment.NewLine &
                        "                NbPaiements=@NbPaiements," & Environment.NewLine &
                        "                DerniereDatePaiement=@DerniereDatePaiement," & Environment.NewLine &
                        "                DtRealisationPrestation=@DtRealisationPrestation," & Environment.NewLine &
                        "                NumDetenteur=@NumDetenteur" & Environment.NewLine &
                        "            WHERE IdFacture=@IdFacture;" & Environment.NewLine &
                        Environment.NewLine &
                        "     IF (@MODE='D')" & Environment.NewLine &
                        "            DELETE FROM dbo.FAC_FACTURE" & Environment.NewLine &
                        "            WHERE IdFacture = @IdFacture;" & Environment.NewLine &
                        Environment.NewLine &
                        "END"
        )
    End Sub


    Private Sub Maj_Commande()
        ' Orders keep NULL until the fill step writes their invoice's number through CdCommande.
        ' Orders that no TypeTiers=1 invoice points to stay NULL.
        Enqueue("ALTER TABLE dbo.FAC_CDE_COMMANDE ADD NumDetenteur varchar(12) NULL;")
        ' The modes work as in the invoice procedure. 'I' inserts with DtCreation from GETDATE and
        ' returns SCOPE_IDENTITY in @IdCommande. 'U' overwrites every listed column of the row
        ' matching @IdCommande, 'D' deletes that row, and other modes change nothing. The insert
        ' lists 19 columns, filled by the 18 data parameters plus GETDATE, in the same order. A
        ' column added to the column list but not to the value list makes this ALTER fail with a
        ' count mismatch. An update that passes NULL for @NumDetenteur clears the value the fill
        ' step wrote.
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_CDE_COMMANDE" & Environment.NewLine &
                        "       @MODE char(1)," & Environment.NewLine &
                        "       @IdCommande int OUTPUT," & Environment.NewLine &
                        "       @NumCommande smallint," & Environment.NewLine &
                        "       @CdAnnee char(2)," & Environment.NewLine &
                        "       @CdPrestation int," & Environment.NewLine &
                        "       @TypeTiers int," & Environment.NewLine &
                        "       @CpTiers char(2)," & Environment.NewLine &
                        "       @NumTiers char(8)," & Environment.NewLine &
                        "       @CdFabricant varchar(1)," & Environment.NewLine &
                        "       @TypeFacture char(1)," & Environment.NewLine &
                        "       @TypePaiement varchar(1)," & Environment.NewLine &
                        "       @DetailPaiement varchar(50)," & Environment.NewLine &
                        "       @Commentaire varchar(255)," & Environment.NewLine &
                        "       @CdOrganisme char(5)," & Environment.NewLine &
                        "       @CdLotCommandes int," & Environment.NewLine &
                        "       @MoisCL varchar(6)," & Environment.NewLine &
                        "       @SectCL varchar(3)," & Environment.NewLine &
                        "       @DtValeur datetime," & Environment.NewLine &
                        "       @DtRealisationPrestation datetime," & Environment.NewLine &
                        "       @NumDetenteur varchar(12)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "     IF (@MODE='I')" & Environment.NewLine &
                        "            BEGIN" & Environment.NewLine &
                        "            INSERT INTO dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                        "                   (NumCommande," & Environment.NewLine &
                        "                    CdAnnee," & Environment.NewLine &
                        "                    CdPrestation," & Environment.NewLine &
                        "                    TypeTiers," & Environment.NewLine &
                        "                    CpTiers," & Environment.NewLine &
                        "                    NumTiers," & Environment.NewLine &
                        "                    DtCreation," & Environment.NewLine &
                        "                    CdFabricant," & Environment.NewLine &
                        "                    TypeFacture," & Environment.NewLine &
                        "                    TypePaiement," & Environment.NewLine &
                        "                    DetailPaiement," & Environment.NewLine &
                        "                    Commentaire," & Environment.NewLine &
                        "                    CdOrganisme," & Environment.NewLine &
                        "                    CdLotCommandes," & Environment.NewLine &
                        "                    MoisCL," & Environment.NewLine &
                        "                    SectCL," & Environment.NewLine &
                        "                    DtValeur," & Environment.NewLine &
                        "                    DtRealisationPrestation," & Environment.NewLine &
                        "                    NumDetenteur)" & Environment.NewLine &
                        "            VALUES" & Environment.NewLine &
                        "                   (@NumCommande," & Environment.NewLine &
                        "                    @CdAnnee," & Environment.NewLine &
                        "                    @CdPrestation," & Environment.NewLine &
                        "                    @TypeTiers," & Environment.NewLine &
                        "                    @CpTiers," & Environment.NewLine &
                        "                    @NumTiers," & Environment.NewLine &
                        "                    GETDATE()," & Environment.NewLine &
                        "                    @CdFabricant," & Environment.NewLine &
                        "                    @TypeFacture," & Environment.NewLine &
                        "                    @TypePaiement," & Environment.NewLine &
                        "                    @DetailPaiement," & Environment.NewLine &
                        "                    @Commentaire," & Environment.NewLine &
                        "                    @CdOrganisme," & Environment.NewLine &
                        "                    @CdLotCommandes," & Environment.NewLine &
                        "                    @MoisCL," & Environment.NewLine &
                        "                    @SectCL," & Environment.NewLine &
                        "                    @DtValeur," & Environment.NewLine &
                        "                    @DtRealisationPrestation," & Environment.NewLine &
                        "                    @NumDetenteur);" & Environment.NewLine &
                        "            SET @IdCommande = SCOPE_IDENTITY();" & Environment.NewLine &
                        "            END" & Environment.NewLine &
                        Environment.NewLine &
                        "     IF (@MODE='U')" & Environment.NewLine &
                        "            UPDATE dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                        "            SET NumCommande=@NumCommande," & Environment.NewLine &
                        "                CdAnnee=@CdAnnee," & Environment.NewLine &
                        "                CdPrestation=@CdPrestation," & Environment.NewLine &
                        "                TypeTiers=@TypeTiers," & Environment.NewLine &
                        "                CpTiers=@CpTiers," & Environment.NewLine &
                        "                NumTiers=@NumTiers," & Environment.NewLine &
                        "                CdFabricant=@CdFabricant," & Environment.NewLine &
                        "                TypeFacture=@TypeFacture," & Environment.NewLine &
                        "                TypePaiement=@TypePaiement," & Environment.NewLine &
                        "                DetailPaiement=@DetailPaiement," & Environment.NewLine &
                        "                Commentaire=@Commentaire," & Environment.NewLine &
                        "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                        "                CdLotCommandes=@CdLotCommandes," & Environment.NewLine &
                        "                MoisCL=@MoisCL," & Environment.NewLine &
                        "                SectCL=@SectCL," & Environment.NewLine &
                        "                DtValeur=@DtValeur," & Environment.NewLine &
                        "                DtRealisationPrestation=@DtRealisationPrestation," & Environment.NewLine &
                        "                NumDetenteur=@NumDetenteur" & Environment.NewLine &
                        "            WHERE IdCommande=@IdCommande;" & Environment.NewLine &
                        Environment.NewLine &
                        "     IF (@MODE='D')" & Environment.NewLine &
                        "            DELETE FROM dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                        "            WHERE IdCommande = @IdCommande;" & Environment.NewLine &
                        Environment.NewLine &
                        "END"
        )
    End Sub


    Private Sub Maj_Cotisation()
        ' Supplements keep NULL until the fill step writes their invoice's number through
        ' CdComplCotisation. Supplements that no TypeTiers=1 invoice points to stay NULL.
        Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD NumDetenteur varchar(12) NULL;")
        ' Has 46 data parameters after @MODE and @IdComplCotisation. The insert adds DtCreation
        ' from GETDATE right after TypeFacture, giving 47 columns and 47 values that must stay in
        ' the same order. Parameter types set the ranges callers must respect. decimal(3,0)
        ' accepts up to 999 and decimal(4,0) up to 9999, so passing 1000 for @NbTotalN98 fails
        ' with an overflow. @NbPages is a tinyint limited to 0 through 255. As in the other
        ' procedures, 'U' never touches DtCreation, and an unknown mode does nothing.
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
                        "       @AvecIpgSurNbBovins bit," & Environment.NewLine &
                        "       @AvecForfaitOC bit," & Environment.NewLine &
                        "       @AvecForfaitCvoOC bit," & Environment.NewLine &
                        "       @AvecCvoOvins bit," & Environment.NewLine &
                        "       @AvecCvoCaprins bit," & Environment.NewLine &
                        "       @AnneeRecensementOC varchar(4)," & Environment.NewLine &
                        "       @OvinsLaitReproducteurs decimal(4,0)," & Environment.NewLine &
                        "       @OvinsViandeReproducteurs decimal(4,0)," & Environment.NewLine &
                        "       @CaprinsLaitReproducteurs decimal(4,0)," & Environment.NewLine &
                        "       @CaprinsViandeReproducteurs decimal(4,0)," & Environment.NewLine &
                        "       @OvinsEngraissesAnneePassee decimal(4,0)," & Environment.NewLine &
                        "       @CaprinsEngraissesAnneePassee decimal(4,0)," & Environment.NewLine &
                        "       @DtValeur datetime," & Environment.NewLine &
                        "       @NumDetenteur varchar(12)" & Environment.NewLine &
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
                        "                    AvecIpgSurNbBovins," & Environment.NewLine &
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
                        "                    NumDetenteur)" & Environment.NewLine &
                        "            VALUES" & Environment.NewLine &
                        "                   (@CpTiers," & Environment.NewLine &
                        "                    @NumTiers," & Environment.NewLine &
                        "                    @TypeTiers," & Environment.NewLine &
                        "                    @CdAnnee," & Environment.NewLine &
                        "                    @CdOrganisme," & Environment.NewLine &
                        "                    @CdTypeCotisation," & Environment.NewLine &
                        "                    @TypeFacture," & Environment.NewLine &
                        "                    GETDATE()," & Environment.NewLine &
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
                        "                    @AvecIpgSurNbBovins," & Environment.NewLine &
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
                        "                    @NumDetenteur);" & Environment.NewLine &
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
                        "                AvecIpgSurNbBovins=@AvecIpgSurNbBovins," & Environment.NewLine &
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
                        "                NumDetenteur=@NumDetenteur" & Environment.NewLine &
                        "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine &
                        Environment.NewLine &
                        "     IF (@MODE='D')" & Environment.NewLine &
                        "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                        "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine &
                        Environment.NewLine &
                        "END"
        )
    End Sub


    ''' <summary>
    ''' Copies the register's Detenteur onto existing invoices and onto the order and supplement
    ''' each one links to. The SELECT and the register lookups run at once, against the tables as
    ''' they are before any queued statement runs; that is why the SELECT reads no NumDetenteur. The
    ''' UPDATE statements are only queued, after the ALTER TABLE statements added earlier.
    ''' </summary>
    Private Sub Maj_NumDetenteur()
        ' The worker that both reads now and receives the queued statements.
        Dim db = DatabaseWorker
        ' Only invoices with TypeTiers=1 are read. Invoices of any other tiers type, and the
        ' orders and supplements reached only through them, keep NULL.
        Dim dt = db.GetDataTable(CommandType.Text,
                                 "SELECT IdFacture, CdCommande, CdComplCotisation, CpTiers, NumTiers, DtValeur " &
                                 "FROM dbo.FAC_FACTURE " &
                                 "WHERE TypeTiers=1"
                                 )
        ' Each invoice costs one or two procedure calls made right away, plus one to three queued
        ' statements. For example, 10,000 invoices that each link to an order and a supplement
        ' give up to 20,000 calls and 30,000 UPDATE statements.
        For Each dr As DataRow In dt.Rows
            ' Looks up the register row at the invoice's value date, so the number stored is the
            ' one that held then, not the current one. The invoice's CpTiers goes in as
            ' @PaysTiers. A NULL DtValeur skips this lookup and goes straight to the procedure
            ' without a date.
            Dim drTiers = If(IsDBNull(dr("DtValeur")), Nothing, db.GetDataRow(CommandType.StoredProcedure,
                                        "dbo.sp_get_TIERS_NumTiers_DtRech",
                                        New SqlParameter("@PaysTiers", dr("CpTiers").ToString),
                                        New SqlParameter("@NumTiers", dr("NumTiers").ToString),
                                        New SqlParameter("@DtRech", CDate(dr("DtValeur")))
                                        ))
            ' When no register row matches the value date, the procedure without a date is tried
            ' instead. An invoice whose tiers neither finds is skipped, and it and its links keep
            ' NULL.
            If drTiers Is Nothing Then
                ' This lookup runs in two cases: the invoice had no DtValeur, or the dated lookup
                ' found no register row. For example, an invoice with DtValeur set and a match
                ' costs one call, with DtValeur set and no match it costs two, and with DtValeur
                ' NULL it costs one, made here. CpTiers and NumTiers are passed through ToString,
                ' so a NULL in either becomes an empty string rather than a SQL NULL. Both lookups
                ' run now, inside this loop and not through the queue, so they see the register as
                ' it is when FillSqlCommands runs.
                drTiers = db.GetDataRow(CommandType.StoredProcedure,
                                        "dbo.sp_get_TIERS_NumTiers_Dernier",
                                        New SqlParameter("@PaysTiers", dr("CpTiers").ToString),
                                        New SqlParameter("@NumTiers", dr("NumTiers").ToString)
                                        )
            End If
            ' Only a missing row leads to the skip. A row that is found but whose Detenteur is
            ' NULL passes this test. Because DBNull reads as an empty string, the invoice and its
            ' linked order and supplement are then set to '' instead of staying NULL.
            If drTiers Is Nothing Then
                ' Nothing has been queued for this invoice yet at this point, so skipping here
                ' leaves no partial set of updates. Either all of its one to three UPDATE
                ' statements are queued below, or none are.
                Continue For
            End If
            ' The number is written as a string literal. Trim drops the surrounding spaces, and
            ' doubling each single quote keeps the value a single literal: one quote in the value
            ' is written as two. After trimming the value must fit in the 12 characters of the
            ' column. The same value goes to the linked order and supplement below, so all three
            ' rows of one invoice agree.
            Enqueue("UPDATE dbo.FAC_FACTURE SET NumDetenteur='{1}' WHERE IdFacture={0};".ToFormatInvariant(dr("IdFacture").ToString, drTiers("Detenteur").ToString.Trim.Replace("'", "''")))
            ' A NULL CdCommande reads as DBNull, whose ToString is empty, so invoices with no
            ' order queue no order update. If several invoices point at the same order, each
            ' queues its own update and the last one queued wins. That order follows the SELECT,
            ' which has no ORDER BY.
            If Not String.IsNullOrEmpty(dr("CdCommande").ToString.Trim) Then
                ' CdCommande is used as the order's IdCommande.
                Enqueue("UPDATE dbo.FAC_CDE_COMMANDE SET NumDetenteur='{1}' WHERE IdCommande={0};".ToFormatInvariant(dr("CdCommande").ToString, drTiers("Detenteur").ToString.Trim.Replace("'", "''")))
            End If
            ' Same rule for supplements: a NULL CdComplCotisation queues nothing, and when several
            ' invoices share one supplement, the last one queued wins.
            If Not String.IsNullOrEmpty(dr("CdComplCotisation").ToString.Trim) Then
                ' CdComplCotisation is used as the supplement's IdComplCotisation.
                Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET NumDetenteur='{1}' WHERE IdComplCotisation={0};".ToFormatInvariant(dr("CdComplCotisation").ToString, drTiers("Detenteur").ToString.Trim.Replace("'", "''")))
            End If
        Next
    End Sub
End Class
End Namespace
