Imports GallaTor.Data.SqlServer
Imports GallaTor.Data
Imports Lordaren.InterServices.Data.Updates
Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Database updater from version 0066 to version 0067
    ''' </summary>
    Friend NotInheritable Class Version0066To0067Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' New instance
        ''' </summary>
        Public Sub New()
            ' The last two arguments are the schema version this step expects to find and the one
            ' it leaves behind. They match the class name, and the next step,
            ' Version0067To0068Updater, starts at 67. Changing either number breaks the chain of
            ' steps.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 66, 67)
        End Sub

        ''' <summary>
        ''' Fills sql commands
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Only one helper is queued here. Inside it, the invoice renumbering is queued before
            ' the procedure change. Neither statement depends on the other's result. After both
            ' have run, the insert mode of Action_FAC_FACTURE numbers new year '12' invoices after
            ' the highest NumOrdre that the renumbering copied in.
            MajFacture()
        End Sub

        ''' <summary>
        ''' Queues two commands: a one-off data change on dbo.FAC_FACTURE and a full replacement of
        ''' dbo.Action_FAC_FACTURE. The second is plain text, so its parameter list and column lists
        ''' must be kept in step with the table by hand. A column added to the table is only written
        ''' by this procedure once it appears in all four places: the parameter list, the INSERT
        ''' column list, the VALUES list and the UPDATE SET list.
        ''' </summary>
        Private Sub MajFacture()
            ' Copies each order's NumCommande into NumOrdre for every invoice whose Annee is the
            ' two-character string '12'. Invoices of any other year are not touched. Because of
            ' the INNER JOIN, an invoice whose CdCommande is NULL, or points to no row of
            ' dbo.FAC_CDE_COMMANDE, keeps its current NumOrdre. Two invoices that point to the
            ' same order both receive that order's NumCommande. The statement only copies values,
            ' so running it again with unchanged orders writes the same numbers.
            EnqueueWithInfo("UPDATE dbo.FAC_FACTURE" & Environment.NewLine & _
                    "SET NumOrdre = cde.NumCommande" & Environment.NewLine & _
                    "FROM dbo.FAC_CDE_COMMANDE cde" & Environment.NewLine & _
                    "INNER JOIN dbo.FAC_FACTURE f" & Environment.NewLine & _
                    "ON cde.IdCommande = f.CdCommande" & Environment.NewLine & _
                    "WHERE (f.Annee='12');")
            ' Replaces the procedure body, so dbo.Action_FAC_FACTURE must already exist. @MODE 'I'
            ' inserts, 'U' updates and 'D' deletes the row matching @IdFacture; any other value
            ' changes nothing. In insert mode, NumOrdre is the highest NumOrdre for the same
            ' CdOrganisme and Annee plus one, and the caller's value is ignored. For example, a
            ' highest value of 41 gives 42, and no matching row gives NULL, then 0, then 1.
            ' DtCreation comes from GETDATE(), and the new identity is returned through
            ' @IdFacture. Update mode never rewrites NumOrdre or DtCreation.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_FACTURE" & Environment.NewLine & _
                                "       @MODE char(1)," & Environment.NewLine & _
                                "       @IdFacture int OUTPUT," & Environment.NewLine & _
                                "       @TypeTiers int," & Environment.NewLine & _
                                "       @CpTiers char(2)," & Environment.NewLine & _
                                "       @NumTiers char(8)," & Environment.NewLine & _
                                "       @Annee char(2)," & Environment.NewLine & _
                                "       @Civilite varchar(4)," & Environment.NewLine & _
                                "       @Nom varchar(30)," & Environment.NewLine & _
                                "       @Adresse varchar(30)," & Environment.NewLine & _
                                "       @Adresse2 varchar(30)," & Environment.NewLine & _
                                "       @CodePostal char(5)," & Environment.NewLine & _
                                "       @Ville varchar(30)," & Environment.NewLine & _
                                "       @CdOrganisme char(5)," & Environment.NewLine & _
                                "       @UserCreation varchar(10)," & Environment.NewLine & _
                                "       @OrigineCreation char(1)," & Environment.NewLine & _
                                "       @DtMiseEnFact datetime," & Environment.NewLine & _
                                "       @CdDemandeFact int," & Environment.NewLine & _
                                "       @DtLimitePaiement datetime," & Environment.NewLine & _
                                "       @Annule bit," & Environment.NewLine & _
                                "       @DtAnnulation datetime," & Environment.NewLine & _
                                "       @MotifAnnulation varchar(50)," & Environment.NewLine & _
                                "       @UserAnnulation varchar(10)," & Environment.NewLine & _
                                "       @SectCL varchar(3)," & Environment.NewLine & _
                                "       @CdComplCotisation int," & Environment.NewLine & _
                                "       @TypeFacture char(1)," & Environment.NewLine & _
                                "       @CdCommande int," & Environment.NewLine & _
                                "       @CdPrestation int," & Environment.NewLine & _
                                "       @CdLotPaiements int," & Environment.NewLine & _
                                "       @OrdreLotPaiements smallint," & Environment.NewLine & _
                                "       @MoisCL varchar(6)," & Environment.NewLine & _
                                "       @Observations varchar(255)," & Environment.NewLine & _
                                "       @DtValeur datetime," & Environment.NewLine & _
                                "       @Statut varchar(2)," & Environment.NewLine & _
                                "       @BrutHT decimal(8,2)," & Environment.NewLine & _
                                "       @BrutTVA decimal(8,2)," & Environment.NewLine & _
                                "       @BrutTTC decimal(8,2)," & Environment.NewLine & _
                                "       @RemiseHT decimal(8,2)," & Environment.NewLine & _
                                "       @RemiseTVA decimal(8,2)," & Environment.NewLine & _
                                "       @RemiseTTC decimal(8,2)," & Environment.NewLine & _
                                "       @NetHT decimal(8,2)," & Environment.NewLine & _
                                "       @NetTVA decimal(8,2)," & Environment.NewLine & _
                                "       @NetTTC decimal(8,2)," & Environment.NewLine & _
                                "       @TotalPaye decimal(8,2)," & Environment.NewLine & _
                                "       @ResteAPayer decimal(8,2)," & Environment.NewLine & _
                                "       @NbArticles int," & Environment.NewLine & _
                                "       @NbPaiements int," & Environment.NewLine & _
                                "       @DerniereDatePaiement datetime," & Environment.NewLine & _
                                "       @DtRealisationPrestation datetime," & Environment.NewLine & _
                                "       @NumDetenteur varchar(12)," & Environment.NewLine & _
                                "       @CdBordereauATM int," & Environment.NewLine & _
                                "       @CdMuseTitre int," & Environment.NewLine & _
                                "       @AjustementSuiteTitre decimal(5,3)" & Environment.NewLine & _
                                "AS" & Environment.NewLine & _
                                "BEGIN" & Environment.NewLine & _
                                "     IF (@MODE='I')" & Environment.NewLine & _
                                "            BEGIN" & Environment.NewLine & _
                                Environment.NewLine & _
                                "     		DECLARE @NextNum smallint;" & Environment.NewLine & _
                                "     		SELECT @NextNum =(SELECT Max(NumOrdre)" & Environment.NewLine & _
                                "     	        	   		  FROM dbo.FAC_FACTURE" & Environment.NewLine & _
                                "     				   		  WHERE ((CdOrganisme=@CdOrganisme) AND (Annee=@Annee))" & Environment.NewLine & _
                                "               	             )" & Environment.NewLine & _
                                "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine & _
                                Environment.NewLine & _
                                "            INSERT INTO dbo.FAC_FACTURE" & Environment.NewLine & _
                                "                   (TypeTiers," & Environment.NewLine & _
                                "                    CpTiers," & Environment.NewLine & _
                                "                    NumTiers," & Environment.NewLine & _
                                "                    Annee," & Environment.NewLine & _
                                "                    NumOrdre," & Environment.NewLine & _
                                "                    Civilite," & Environment.NewLine & _
                                "                    Nom," & Environment.NewLine & _
                                "                    Adresse," & Environment.NewLine & _
                                "                    Adresse2," & Environment.NewLine & _
                                "                    CodePostal," & Environment.NewLine & _
                                "                    Ville," & Environment.NewLine & _
                                "                    CdOrganisme," & Environment.NewLine & _
                                "                    DtCreation," & Environment.NewLine & _
                                "                    UserCreation," & Environment.NewLine & _
                                "                    OrigineCreation," & Environment.NewLine & _
                                "                    DtMiseEnFact," & Environment.NewLine & _
                                "                    CdDemandeFact," & Environment.NewLine & _
                                "                    DtLimitePaiement," & Environment.NewLine & _
                                "                    Annule," & Environment.NewLine & _
                                "                    DtAnnulation," & Environment.NewLine & _
                                "                    MotifAnnulation," & Environment.NewLine & _
                                "                    UserAnnulation," & Environment.NewLine & _
                                "                    SectCL," & Environment.NewLine & _
                                "                    CdComplCotisation," & Environment.NewLine & _
                                "                    TypeFacture," & Environment.NewLine & _
                                "                    CdCommande," & Environment.NewLine & _
                                "                    CdPrestation," & Environment.NewLine & _
                                "                    CdLotPaiements," & Environment.NewLine & _
                                "                    OrdreLotPaiements," & Environment.NewLine & _
                                "                    MoisCL," & Environment.NewLine & _
                                "                    Observations," & Environment.NewLine & _
                                "                    DtValeur," & Environment.NewLine & _
                                "                    Statut," & Environment.NewLine & _
                                "                    BrutHT," & Environment.NewLine & _
                                "                    BrutTVA," & Environment.NewLine & _
                                "                    BrutTTC," & Environment.NewLine & _
                                "                    RemiseHT," & Environment.NewLine & _
                                "                    RemiseTVA," & Environment.NewLine & _
                                "                    RemiseTTC," & Environment.NewLine & _
                                "                    NetHT," & Environment.NewLine & _
                                "                    NetTVA," & Environment.NewLine & _
                                "                    NetTTC," & Environment.NewLine & _
                                "                    TotalPaye," & Environment.NewLine & _
                                "                    ResteAPayer," & Environment.NewLine & _
                                "                    NbArticles," & Environment.NewLine & _
                                "                    NbPaiements," & Environment.NewLine & _
                                "                    DerniereDatePaiement," & Environment.NewLine & _
                                "                    DtRealisationPrestation," & Environment.NewLine & _
                                "                    NumDetenteur," & Environment.NewLine & _
                                "                    CdBordereauATM," & Environment.NewLine & _
                                "                    CdMuseTitre," & Environment.NewLine & _
                                "                    AjustementSuiteTitre)" & Environment.NewLine & _
                                "            VALUES" & Environment.NewLine & _
                                "                   (@TypeTiers," & Environment.NewLine & _
                                "                    @CpTiers," & Environment.NewLine & _
                                "                    @NumTiers," & Environment.NewLine & _
                                "                    @Annee," & Environment.NewLine & _
                                "                    @NextNum + 1," & Environment.NewLine & _
                                "                    @Civilite," & Environment.NewLine & _
                                "                    @Nom," & Environment.NewLine & _
                                "                    @Adresse," & Environment.NewLine & _
                                "                    @Adresse2," & Environment.NewLine & _
                                "                    @CodePostal," & Environment.NewLine & _
                                "                    @Ville," & Environment.NewLine & _
                                "                    @CdOrganisme," & Environment.NewLine & _
                                "                    GETDATE()," & Environment.NewLine & _
                                "                    @UserCreation," & Environment.NewLine & _
                                "                    @OrigineCreation," & Environment.NewLine & _
                                "                    @DtMiseEnFact," & Environment.NewLine & _
                                "                    @CdDemandeFact," & Environment.NewLine & _
                                "                    @DtLimitePaiement," & Environment.NewLine & _
                                "                    @Annule," & Environment.NewLine & _
                                "                    @DtAnnulation," & Environment.NewLine & _
                                "                    @MotifAnnulation," & Environment.NewLine & _
                                "                    @UserAnnulation," & Environment.NewLine & _
                                "                    @SectCL," & Environment.NewLine & _
                                "                    @CdComplCotisation," & Environment.NewLine & _
                                "                    @TypeFacture," & Environment.NewLine & _
                                "                    @CdCommande," & Environment.NewLine & _
                                "                    @CdPrestation," & Environment.NewLine & _
                                "                    @CdLotPaiements," & Environment.NewLine & _
                                "                    @OrdreLotPaiements," & Environment.NewLine & _
                                "                    @MoisCL," & Environment.NewLine & _
                                "                    @Observations," & Environment.NewLine & _
                                "                    @DtValeur," & Environment.NewLine & _
                                "                    @Statut," & Environment.NewLine & _
                                "                    @BrutHT," & Environment.NewLine & _
                                "                    @BrutTVA," & Environment.NewLine & _
                                "                    @BrutTTC," & Environment.NewLine & _
                                "                    @RemiseHT," & Environment.NewLine & _
                                "                    @RemiseTVA," & Environment.NewLine & _
                                "                    @RemiseTTC," & Environment.NewLine & _
                                "                    @NetHT," & Environment.NewLine & _
                                "                    @NetTVA," & Environment.NewLine & _
                                "                    @NetTTC," & Environment.NewLine & _
                                "                    @TotalPaye," & Environment.NewLine & _
                                "                    @ResteAPayer," & Environment.NewLine & _
                                "                    @NbArticles," & Environment.NewLine & _
                                "                    @NbPaiements," & Environment.NewLine & _
                                "                    @DerniereDatePaiement," & Environment.NewLine & _
                                "                    @DtRealisationPrestation," & Environment.NewLine & _
                                "                    @NumDetenteur," & Environment.NewLine & _
                                "                    @CdBordereauATM," & Environment.NewLine & _
                                "                    @CdMuseTitre," & Environment.NewLine & _
                                "                    @AjustementSuiteTitre);" & Environment.NewLine & _
                                "            SET @IdFacture = SCOPE_IDENTITY();" & Environment.NewLine & _
                                "            END" & Environment.NewLine & _
                                Environment.NewLine & _
                                "     IF (@MODE='U')" & Environment.NewLine & _
                                "            UPDATE dbo.FAC_FACTURE" & Environment.NewLine & _
                                "            SET TypeTiers=@TypeTiers," & Environment.NewLine & _
                                "                CpTiers=@CpTiers," & Environment.NewLine & _
                                "                NumTiers=@NumTiers," & Environment.NewLine & _
                                "                Annee=@Annee," & Environment.NewLine & _
                                "                Civilite=@Civilite," & Environment.NewLine & _
                                "                Nom=@Nom," & Environment.NewLine & _
                                "                Adresse=@Adresse," & Environment.NewLine & _
                                "                Adresse2=@Adresse2," & Environment.NewLine & _
                                "                CodePostal=@CodePostal," & Environment.NewLine & _
                                "                Ville=@Ville," & Environment.NewLine & _
                                "                CdOrganisme=@CdOrganisme," & Environment.NewLine & _
                                "                DtMiseEnFact=@DtMiseEnFact," & Environment.NewLine & _
                                "                CdDemandeFact=@CdDemandeFact," & Environment.NewLine & _
                                "                DtLimitePaiement=@DtLimitePaiement," & Environment.NewLine & _
                                "                Annule=@Annule," & Environment.NewLine & _
                                "                DtAnnulation=@DtAnnulation," & Environment.NewLine & _
                                "                MotifAnnulation=@MotifAnnulation," & Environment.NewLine & _
                                "                UserAnnulation=@UserAnnulation," & Environment.NewLine & _
                                "                SectCL=@SectCL," & Environment.NewLine & _
                                "                CdComplCotisation=@CdComplCotisation," & Environment.NewLine & _
                                "                TypeFacture=@TypeFacture," & Environment.NewLine & _
                                "                CdCommande=@CdCommande," & Environment.NewLine & _
                                "                CdPrestation=@CdPrestation," & Environment.NewLine & _
                                "                CdLotPaiements=@CdLotPaiements," & Environment.NewLine & _
                                "                OrdreLotPaiements=@OrdreLotPaiements," & Environment.NewLine & _
                                "                MoisCL=@MoisCL," & Environment.NewLine & _
                                "                Observations=@Observations," & Environment.NewLine & _
                                "                DtValeur=@DtValeur," & Environment.NewLine & _
                                "                Statut=@Statut," & Environment.NewLine & _
                                "                BrutHT=@BrutHT," & Environment.NewLine & _
                                "                BrutTVA=@BrutTVA," & Environment.NewLine & _
                                "                BrutTTC=@BrutTTC," & Environment.NewLine & _
                                "                RemiseHT=@RemiseHT," & Environment.NewLine & _
                                "                RemiseTVA=@RemiseTVA," & Environment.NewLine & _
                                "                RemiseTTC=@RemiseTTC," & Environment.NewLine & _
                                "                NetHT=@NetHT," & Environment.NewLine & _
                                "                NetTVA=@NetTVA," & Environment.NewLine & _
                                "                NetTTC=@NetTTC," & Environment.NewLine & _
                                "                TotalPaye=@TotalPaye," & Environment.NewLine & _
                                "                ResteAPayer=@ResteAPayer," & Environment.NewLine & _
                                "                NbArticles=@NbArticles," & Environment.NewLine & _
                                "                NbPaiements=@NbPaiements," & Environment.NewLine & _
                                "                DerniereDatePaiement=@DerniereDatePaiement," & Environment.NewLine & _
                                "                DtRealisationPrestation=@DtRealisationPrestation," & Environment.NewLine & _
                                "                NumDetenteur=@NumDetenteur," & Environment.NewLine & _
                                "                CdBordereauATM=@CdBordereauATM," & Environment.NewLine & _
                                "                CdMuseTitre=@CdMuseTitre," & Environment.NewLine & _
                                "                AjustementSuiteTitre=@AjustementSuiteTitre" & Environment.NewLine & _
                                "            WHERE IdFacture=@IdFacture;" & Environment.NewLine & _
                                Environment.NewLine & _
                                "     IF (@MODE='D')" & Environment.NewLine & _
                                "            DELETE FROM dbo.FAC_FACTURE" & Environment.NewLine & _
                                "            WHERE IdFacture = @IdFacture;" & Environment.NewLine & _
                                Environment.NewLine & _
                                "END")
        End Sub

    End Class

End Namespace
