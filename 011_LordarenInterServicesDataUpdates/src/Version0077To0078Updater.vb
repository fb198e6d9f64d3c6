Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Moves the schema from version 77 to 78. It adds a TauxRemise discount rate to orders and
    ''' invoices, redefines their save procedures to read and write it, and adds a "not specified"
    ''' entry to REF_DIVERS.
    ''' </summary>
    Friend NotInheritable Class Version0077To0078Updater
        Inherits BaseSqlServerUpdater


#Region "Public Constructors "

        ''' <summary>
        ''' Takes no arguments and passes the base class a worker from
        ''' InterServicesDataWorker.NewInstance, a newly created InterServicesDataChecker and the
        ''' version pair. The work itself comes from the five enqueue calls in FillSqlCommands, in
        ''' this order: the TauxRemise column on FAC_CDE_COMMANDE, then Action_FAC_CDE_COMMANDE,
        ''' then the column on FAC_FACTURE, then Action_FAC_FACTURE, and last the REF_DIVERS row.
        ''' Each procedure comes after the column it uses.
        ''' </summary>
        Public Sub New()
            ' 77 and 78 are the versions this step goes from and to. They must match
            ' Version0076To0077Updater's target and the next updater's source.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 77, 78)
        End Sub

#End Region

#Region "Protected Methods"

        ''' <summary>
        ''' Each column is created before the procedure that names it. SQL Server checks column
        ''' names of existing tables when a procedure is compiled, so redefining the procedure first
        ''' would fail. Steps run in the order they are queued.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' decimal(5, 2) holds rates from -999.99 to 999.99 with two decimals, for example
            ' 12.50.
            EnqueueCreateColumn("dbo", "FAC_CDE_COMMANDE", "TauxRemise", "decimal(5, 2)", True, False, "0")
            ' One procedure handles insert ('I'), update ('U') and delete ('D') through @MODE. Any
            ' other value changes nothing. @TauxRemise has no default, so every caller must now
            ' pass it, or the call fails for a missing parameter. For 'I', @IdCommande is ignored
            ' on entry and returned from SCOPE_IDENTITY(). For 'U' and 'D' it selects the row.
            ' NumCommande counts within a year (CdAnnee) across all organismes sharing the
            ' accounting code @CdComptabilite. With a highest existing number of 41 the new order
            ' gets 42, and the first order of a year gets 1 because a NULL maximum is turned into
            ' 0. @NextNum is smallint, so the numbering is bounded by 32767. DtCreation is set
            ' only on insert. The update leaves NumCommande and DtCreation untouched, so a saved
            ' order keeps its number even if CdAnnee or CdOrganisme changes.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_CDE_COMMANDE" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @CdComptabilite varchar(3)," & Environment.NewLine &
                "       @IdCommande int OUTPUT," & Environment.NewLine &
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
                "       @NumDetenteur varchar(12)," & Environment.NewLine &
                "       @BonCommandeUid varchar(20)," & Environment.NewLine &
                "       @TauxRemise decimal(5, 2)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            BEGIN" & Environment.NewLine & Environment.NewLine &
                "     		DECLARE @NextNum smallint;" & Environment.NewLine &
                "     		SELECT @NextNum =(SELECT Max(c.NumCommande)" & Environment.NewLine &
                "     	        	   		  FROM dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
                "     				   		  INNER JOIN dbo.REF_ORGANISME o ON c.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                "     			              WHERE ((c.CdAnnee=@CdAnnee) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                "               	             )" & Environment.NewLine &
                "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine & Environment.NewLine & Environment.NewLine &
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
                "                    NumDetenteur," & Environment.NewLine &
                "                    BonCommandeUid," & Environment.NewLine &
                "                    TauxRemise)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@NextNum + 1," & Environment.NewLine &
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
                "                    @NumDetenteur," & Environment.NewLine &
                "                    @BonCommandeUid," & Environment.NewLine &
                "                    @TauxRemise);" & Environment.NewLine &
                "            SET @IdCommande = SCOPE_IDENTITY();" & Environment.NewLine &
                "            END" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                "            SET CdAnnee=@CdAnnee," & Environment.NewLine &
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
                "                NumDetenteur=@NumDetenteur," & Environment.NewLine &
                "                BonCommandeUid=@BonCommandeUid," & Environment.NewLine &
                "                TauxRemise=@TauxRemise" & Environment.NewLine &
                "            WHERE IdCommande=@IdCommande;" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                "            WHERE IdCommande = @IdCommande;" & Environment.NewLine & Environment.NewLine &
                "END")

            ' Added to FAC_FACTURE with the same type and arguments as on FAC_CDE_COMMANDE, before
            ' Action_FAC_FACTURE is redefined.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "TauxRemise", "decimal(5, 2)", True, False, "0")
            ' Same insert, update and delete pattern as Action_FAC_CDE_COMMANDE, selected by
            ' @MODE. Only 'I', 'U' and 'D' act. @TauxRemise is a required parameter here as well,
            ' so every caller must supply it. NumOrdre counts within one organisme and one year
            ' (CdOrganisme and Annee). If invoices 1 to 7 exist for that pair, the next gets 8,
            ' and an empty pair starts at 1. As with orders, @NextNum is smallint and the update
            ' never rewrites NumOrdre or DtCreation. Changing Annee or CdOrganisme on update
            ' therefore keeps the old number, and the query in the 76-to-77 step sorts on it. The
            ' brut, remise and net amounts for HT, TVA and TTC are stored as passed, not computed
            ' here. Keeping them consistent with TauxRemise is left to the caller. The INSERT
            ' column list and VALUES list are matched by position, so a new column must be added
            ' at the same place in both and in the UPDATE. @IdFacture is returned from
            ' SCOPE_IDENTITY() on insert and selects the row for 'U' and 'D'.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_FACTURE" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdFacture int OUTPUT," & Environment.NewLine &
                "       @TypeTiers int," & Environment.NewLine &
                "       @CpTiers char(2)," & Environment.NewLine &
                "       @NumTiers char(8)," & Environment.NewLine &
                "       @Annee char(2)," & Environment.NewLine &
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
                "       @NumDetenteur varchar(12)," & Environment.NewLine &
                "       @CdBordereauATM int," & Environment.NewLine &
                "       @CdMuseTitre int," & Environment.NewLine &
                "       @AjustementSuiteTitre decimal(5,3)," & Environment.NewLine &
                "       @TauxRemise decimal(5,3)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            BEGIN" & Environment.NewLine & Environment.NewLine &
                "     		DECLARE @NextNum smallint;" & Environment.NewLine &
                "     		SELECT @NextNum =(SELECT Max(NumOrdre)" & Environment.NewLine &
                "     	        	   		  FROM dbo.FAC_FACTURE" & Environment.NewLine &
                "     				   		  WHERE ((CdOrganisme=@CdOrganisme) AND (Annee=@Annee))" & Environment.NewLine &
                "               	             )" & Environment.NewLine &
                "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine & Environment.NewLine &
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
                "                    NumDetenteur," & Environment.NewLine &
                "                    CdBordereauATM," & Environment.NewLine &
                "                    CdMuseTitre," & Environment.NewLine &
                "                    AjustementSuiteTitre," & Environment.NewLine &
                "                    TauxRemise)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@TypeTiers," & Environment.NewLine &
                "                    @CpTiers," & Environment.NewLine &
                "                    @NumTiers," & Environment.NewLine &
                "                    @Annee," & Environment.NewLine &
                "                    @NextNum + 1," & Environment.NewLine &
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
                "                    @NumDetenteur," & Environment.NewLine &
                "                    @CdBordereauATM," & Environment.NewLine &
                "                    @CdMuseTitre," & Environment.NewLine &
                "                    @AjustementSuiteTitre," & Environment.NewLine &
                "                    @TauxRemise);" & Environment.NewLine &
                "            SET @IdFacture = SCOPE_IDENTITY();" & Environment.NewLine &
                "            END" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.FAC_FACTURE" & Environment.NewLine &
                "            SET TypeTiers=@TypeTiers," & Environment.NewLine &
                "                CpTiers=@CpTiers," & Environment.NewLine &
                "                NumTiers=@NumTiers," & Environment.NewLine &
                "                Annee=@Annee," & Environment.NewLine &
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
                "                NumDetenteur=@NumDetenteur," & Environment.NewLine &
                "                CdBordereauATM=@CdBordereauATM," & Environment.NewLine &
                "                CdMuseTitre=@CdMuseTitre," & Environment.NewLine &
                "                AjustementSuiteTitre=@AjustementSuiteTitre," & Environment.NewLine &
                "                TauxRemise=@TauxRemise" & Environment.NewLine &
                "            WHERE IdFacture=@IdFacture;" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_FACTURE" & Environment.NewLine &
                "            WHERE IdFacture = @IdFacture;" & Environment.NewLine & Environment.NewLine &
                "END")
            ' Runs after both procedures are redefined. It adds, under CodeRef 'NIRECO', the entry
            ' with value '99' labelled "[Non renseigné]" and order 99. The statement has no
            ' existence check, so running it again tries to insert the same row a second time.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('NIRECO','99','[Non renseigné]','99');")
        End Sub

#End Region

    End Class
End Namespace
