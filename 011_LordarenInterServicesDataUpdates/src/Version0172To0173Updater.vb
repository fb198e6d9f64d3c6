Imports GallaTor.Data.SqlServer
Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Upgrade step named for versions 172 to 173. It moves the opportunity key from invoices to
''' invoice lines and rebuilds the procedures and schema-bound views that touch either table.
''' </summary>
Friend NotInheritable Class Version0172To0173Updater
    Inherits BaseSqlServerUpdater
    ''' <summary>
    ''' The constructor takes no parameters, so the worker, the checker and the version pair are all
    ''' fixed inside the class rather than supplied by whoever creates the updater.
    ''' </summary>
    Public Sub New()
        ' The statements that FillSqlCommands queues expect a schema in which FAC_FACTURE still
        ' has BellemexCleRdo. The copy reads that column from the invoices before
        ' Update_FAC_FACTURE drops it, so running this step on a database that no longer has that
        ' column would fail at the copy.
        MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 172, 173)
    End Sub
    ''' <summary>
    ''' Statements are queued in call order, and that order matters. Column added, keys copied,
    ''' suffix applied, then the invoice column dropped.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        ' Must come first. It adds the line column that the copy, the RDO view and the rebuilt
        ' article views all read.
        Update_FAC_ARTICLE()
        ' The view reads line keys live, so creating it before the copy does no harm. It has to
        ' exist before Append_OPPORTUNITY queues its procedure.
        Create_V_FAC_FACTURE_RDO()
        ' Copies each invoice's key onto all of its lines. This must run after the column is added
        ' at the top of Update_FAC_ARTICLE and before Update_FAC_FACTURE drops the invoice column,
        ' or the keys are lost. Each line has a single CdFacture, so each line gets exactly one
        ' value. Lines whose invoice has no key are not touched.
        Enqueue("UPDATE dbo.FAC_ARTICLE" & Environment.NewLine &
                "SET BellemexCleRdo = f.BellemexCleRdo" & Environment.NewLine &
                "FROM dbo.FAC_ARTICLE ar" & Environment.NewLine &
                "INNER JOIN dbo.FAC_FACTURE f" & Environment.NewLine &
                "ON (ar.CdFacture = f.IdFacture)" & Environment.NewLine &
                "WHERE f.BellemexCleRdo IS NOT NULL;")
        ' Runs after the copy because it appends to the copied value. Lines with tariff 4125 or
        ' 4126 get a key ending in "_CVO", for example "K12" becomes "K12_CVO", so they group
        ' apart from the plain key in V_FAC_FACTURE_RDO. The NULL filter keeps a bare "_CVO" from
        ' appearing on lines without a key. Each run appends one more suffix. The column holds 50
        ' characters, so a key longer than 46 characters cannot take the 4 extra characters.
        Enqueue("UPDATE dbo.FAC_ARTICLE" & Environment.NewLine &
                "SET BellemexCleRdo = CONCAT(BellemexCleRdo, '_CVO')" & Environment.NewLine &
                "WHERE BellemexCleRdo IS NOT NULL AND CdTarifArticle IN (4125, 4126);")
        '--- La RDO est passée dans la table des Articles.
        '--- La table FAC_FACTURE réinitialise donc les colonnes d'Bellemex
        Update_FAC_FACTURE()
        '--- Ajout : Jointure avec la vue des RDO rattachées à une Facture
        Append_OPPORTUNITY()
    End Sub
    ''' <summary>
    ''' Adds BellemexCleRdo to the lines, updates the line procedure to write it, and rebuilds both
    ''' article views so they expose it.
    ''' </summary>
    Private Sub Update_FAC_ARTICLE()
        ' Dropped before V_FAC_ARTICLE because it is schema-bound to it. Both are recreated below
        ' with the new column, and CREATE VIEW fails if the view still exists.
        EnqueueDropView("dbo.V_FAC_ARTICLE_TOTAL", True)
        ' This drop has to come after V_FAC_ARTICLE_TOTAL, because that view selects from this
        ' one. A view's select list is fixed when it is created, so the new line key only appears
        ' here once the view is recreated further down in this method, after the column and the
        ' procedure.
        EnqueueDropView("dbo.V_FAC_ARTICLE", True)
        ' Added before the procedure and views below, which all name this column, and before the
        ' copy in FillSqlCommands.
        EnqueueCreateColumn("dbo", "FAC_ARTICLE", "BellemexCleRDO", "varchar (50)", True)
        ' @BellemexCleRdo has no default, so every caller must now pass it. Mode 'U' rewrites every
        ' column, so passing NULL clears the line's key. Only 'I', 'U' and 'D' do anything.
        ' @IdArticle is set only on insert and must be supplied for update and delete.
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_ARTICLE" & Environment.NewLine &
                  "       @MODE char(1)," & Environment.NewLine &
                  "       @IdArticle int OUTPUT," & Environment.NewLine &
                  "       @CdFacture int," & Environment.NewLine &
                  "       @NbElement decimal(9,3)," & Environment.NewLine &
                  "       @CdTarifArticle int," & Environment.NewLine &
                  "       @Observations varchar(255)," & Environment.NewLine &
                  "       @TauxRemise decimal(5,4)," & Environment.NewLine &
                  "       @BellemexCleRdo varchar(50)" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "BEGIN" & Environment.NewLine &
                  "     IF (@MODE='I')" & Environment.NewLine &
                  "            BEGIN" & Environment.NewLine &
                  "            INSERT INTO dbo.FAC_ARTICLE" & Environment.NewLine &
                  "                   (CdFacture," & Environment.NewLine &
                  "                    NbElement," & Environment.NewLine &
                  "                    CdTarifArticle," & Environment.NewLine &
                  "                    Observations," & Environment.NewLine &
                  "                    TauxRemise," & Environment.NewLine &
                  "                    BellemexCleRdo)" & Environment.NewLine &
                  "            VALUES" & Environment.NewLine &
                  "                   (@CdFacture," & Environment.NewLine &
                  "                    @NbElement," & Environment.NewLine &
                  "                    @CdTarifArticle," & Environment.NewLine &
                  "                    @Observations," & Environment.NewLine &
                  "                    @TauxRemise," & Environment.NewLine &
                  "                    @BellemexCleRdo);" & Environment.NewLine &
                  "            SET @IdArticle = SCOPE_IDENTITY();" & Environment.NewLine &
                  "            END" & Environment.NewLine &
                  Environment.NewLine &
                  "     IF (@MODE='U')" & Environment.NewLine &
                  "            UPDATE dbo.FAC_ARTICLE" & Environment.NewLine &
                  "            SET CdFacture=@CdFacture," & Environment.NewLine &
                  "                NbElement=@NbElement," & Environment.NewLine &
                  "                CdTarifArticle=@CdTarifArticle," & Environment.NewLine &
                  "                Observations=@Observations," & Environment.NewLine &
                  "                TauxRemise=@TauxRemise," & Environment.NewLine &
                  "                BellemexCleRdo=@BellemexCleRdo" & Environment.NewLine &
                  "            WHERE IdArticle=@IdArticle;" & Environment.NewLine &
                  Environment.NewLine &
                  "     IF (@MODE='D')" & Environment.NewLine &
                  "            DELETE FROM dbo.FAC_ARTICLE" & Environment.NewLine &
                  "            WHERE IdArticle = @IdArticle;" & Environment.NewLine &
                  Environment.NewLine &
                  "END")

        ' One row per line that has both a tariff and a VAT sector. The inner joins drop lines
        ' missing either, and those lines also drop out of V_FAC_ARTICLE_TOTAL. Example: NbElement
        ' 2.5, MontantUnitHT 10, TauxTVA 0.2 and TauxRemise 0.1 give BrutHT 25, BrutTVA 5,
        ' RemiseHT 2.5, RemiseTVA 0.5, TotalHT 22.5, TotalTVA 4.5 and TotalTTC 27. decimal(11,5)
        ' keeps 6 integer digits, so a line amount of 1,000,000 or more fails the conversion.
        EnqueueWithInfo("CREATE VIEW dbo.V_FAC_ARTICLE" & Environment.NewLine &
                  "WITH SCHEMABINDING" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "  SELECT r.CdFacture," & Environment.NewLine &
                  "         r.IdArticle," & Environment.NewLine &
                  "         r.BellemexCleRdo," & Environment.NewLine &
                  "         r.NbElement," & Environment.NewLine &
                  "         r.Libelle," & Environment.NewLine &
                  "         r.MontantUnitHT," & Environment.NewLine &
                  "         r.CodeTVA," & Environment.NewLine &
                  "         r.TauxTVA," & Environment.NewLine &
                  "         r.BrutHT," & Environment.NewLine &
                  "         r.BrutTVA," & Environment.NewLine &
                  "         (r.BrutHT+r.BrutTVA) AS BrutTTC," & Environment.NewLine &
                  "         r.Observations," & Environment.NewLine &
                  "         r.TauxRemise," & Environment.NewLine &
                  "         r.RemiseHT," & Environment.NewLine &
                  "         r.RemiseTVA," & Environment.NewLine &
                  "         (r.RemiseHT+r.RemiseTVA) AS RemiseTTC," & Environment.NewLine &
                  "         r.BrutHT-r.RemiseHT AS TotalHT," & Environment.NewLine &
                  "         r.BrutTVA-r.RemiseTVA AS TotalTVA," & Environment.NewLine &
                  "         ((r.BrutHT+r.BrutTVA) - (r.RemiseHT+R.RemiseTVA)) AS TotalTTC" & Environment.NewLine &
                  "  FROM (SELECT a.CdFacture," & Environment.NewLine &
                  "               a.IdArticle," & Environment.NewLine &
                  "               a.BellemexCleRdo," & Environment.NewLine &
                  "               a.NbElement," & Environment.NewLine &
                  "               t.Libelle," & Environment.NewLine &
                  "               t.MontantUnitHT," & Environment.NewLine &
                  "               tva.CodeTVA," & Environment.NewLine &
                  "               tva.TauxTVA," & Environment.NewLine &
                  "               CONVERT(decimal(11,5),(a.NbElement*t.MontantUnitHT)) AS BrutHT," & Environment.NewLine &
                  "               CONVERT(decimal(11,5),((a.NbElement*t.MontantUnitHT)*tva.TauxTVA)) AS BrutTVA," & Environment.NewLine &
                  "               a.Observations," & Environment.NewLine &
                  "               a.TauxRemise," & Environment.NewLine &
                  "               CONVERT(decimal(11,5),((a.NbElement*t.MontantUnitHT)*a.TauxRemise)) AS RemiseHT," & Environment.NewLine &
                  "               CONVERT(decimal(11,5),(((a.NbElement*t.MontantUnitHT)*tva.TauxTVA)*a.TauxRemise)) AS RemiseTVA" & Environment.NewLine &
                  "         FROM dbo.FAC_ARTICLE a" & Environment.NewLine &
                  "         INNER JOIN dbo.FAC_TARIF_ARTICLE t ON a.CdTarifArticle = t.IdTarifArticle" & Environment.NewLine &
                  "         INNER JOIN dbo.FAC_SECTEUR_TVA tva ON t.CdSecteurTVA = tva.IdSecteurTVA) r;")

        ' Sums the already rounded line amounts per invoice and rounds the result to 3 decimals.
        ' decimal(9,3) caps each total below 1,000,000. An invoice with no line in V_FAC_ARTICLE
        ' has no row here, not a row of zeros. It is created after V_FAC_ARTICLE because it reads
        ' from it.
        EnqueueWithInfo("CREATE VIEW dbo.V_FAC_ARTICLE_TOTAL" & Environment.NewLine &
                  "WITH SCHEMABINDING" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "  SELECT CdFacture," & Environment.NewLine &
                  "         Count(IdArticle) AS NbArticles," & Environment.NewLine &
                  "         CONVERT(decimal(9,3),Sum(BrutHT)) AS FactureBrutHT," & Environment.NewLine &
                  "         CONVERT(decimal(9,3),Sum(BrutTVA)) AS FactureBrutTVA," & Environment.NewLine &
                  "         CONVERT(decimal(9,3),Sum(BrutTTC)) AS FactureBrutTTC," & Environment.NewLine &
                  "         CONVERT(decimal(9,3),Sum(RemiseHT)) AS FactureRemiseHT," & Environment.NewLine &
                  "         CONVERT(decimal(9,3),Sum(RemiseTVA)) AS FactureRemiseTVA," & Environment.NewLine &
                  "         CONVERT(decimal(9,3),Sum(RemiseTTC)) AS FactureRemiseTTC," & Environment.NewLine &
                  "         CONVERT(decimal(9,3),Sum(TotalHT)) AS FactureTotalHT," & Environment.NewLine &
                  "         CONVERT(decimal(9,3),Sum(TotalTVA)) AS FactureTotalTVA," & Environment.NewLine &
                  "         CONVERT(decimal(9,3),Sum(TotalTTC)) AS FactureTotalTTC" & Environment.NewLine &
                  "  FROM dbo.V_FAC_ARTICLE" & Environment.NewLine &
                  "  GROUP BY CdFacture;")
    End Sub

    ''' <summary>
    ''' Creates the per-invoice key summary and its lookup procedure, both of which read the line
    ''' column added in Update_FAC_ARTICLE.
    ''' </summary>
    Private Sub Create_V_FAC_FACTURE_RDO()
        ' One row per invoice and per distinct line key, with the number of lines carrying that
        ' key. Example: lines keyed "K1", "K1" and "K1_CVO" give two rows, K1 with 2 and K1_CVO
        ' with 1. Lines without a key group together into one row with a NULL key. An invoice
        ' without lines has no row.
        EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE_RDO" & Environment.NewLine &
                  "WITH SCHEMABINDING" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "  SELECT fa.IdFacture," & Environment.NewLine &
                  "         ar.BellemexCleRDO," & Environment.NewLine &
                  "         COUNT(ar.IdArticle) AS NbArticles" & Environment.NewLine &
                  "  FROM dbo.FAC_FACTURE fa" & Environment.NewLine &
                  "  INNER JOIN dbo.FAC_ARTICLE ar ON fa.IdFacture=ar.CdFacture" & Environment.NewLine &
                  "  GROUP BY fa.IdFacture, ar.BellemexCleRDO;")

        ' Lists the keys of one invoice. A NULL-key row, if present, sorts first under ASC. An
        ' unknown invoice returns an empty set.
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_V_FAC_FACTURE_RDO_Facture" & Environment.NewLine &
                  "       @CdFacture int" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "BEGIN" & Environment.NewLine &
                  Environment.NewLine &
                  "     SELECT *" & Environment.NewLine &
                  "     FROM dbo.V_FAC_FACTURE_RDO" & Environment.NewLine &
                  "     WHERE (IdFacture=@CdFacture)" & Environment.NewLine &
                  "     ORDER BY BellemexCleRDO ASC;" & Environment.NewLine &
                  Environment.NewLine &
                  "END")
    End Sub

    ''' <summary>
    ''' Drops the three schema-bound views, removes the invoice column, updates the procedure, and
    ''' recreates the views in dependency order.
    ''' </summary>
    Private Sub Update_FAC_FACTURE()
        ' Dropped before V_FAC_FACTURE because it selects from that view, and a schema-bound view
        ' blocks dropping what it references.
        EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", True)
        ' Dropped after V_FAC_FACTURE_COTISATION, which depends on it, and recreated before it
        ' below.
        EnqueueDropView("dbo.V_FAC_FACTURE", True)
        ' Nothing queued in this class selects from this view, so its place among the three drops
        ' does not matter. It only has to be gone before the CREATE VIEW at the end of this
        ' method, which would otherwise fail because the view still exists.
        EnqueueDropView("dbo.V_FAC_VISU_FACTURE", True)
        ' The key now lives only on FAC_ARTICLE. The views above are schema-bound to FAC_FACTURE,
        ' so they are dropped before the column goes and recreated below without it.
        EnqueueDropColumn("dbo", "FAC_FACTURE", "BellemexCleRdo", True)
        ' The BellemexCleRdo parameter is gone here, so a caller still passing it fails. Insert
        ' numbers NumOrdre per (CdOrganisme, Annee) pair as the current maximum plus one. The
        ' first invoice of a pair gets 1 because a NULL maximum is turned into 0. Update leaves
        ' NumOrdre, DtCreation, UserCreation and OrigineCreation as they were, even if Annee or
        ' CdOrganisme change. DtCreation comes from the server clock, not from a parameter.
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_FACTURE" & Environment.NewLine &
                  "       @MODE char(1)," & Environment.NewLine &
                  "       @IdFacture int OUTPUT," & Environment.NewLine &
                  "       @TypeTiers int," & Environment.NewLine &
                  "       @Annee char(2)," & Environment.NewLine &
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
                  "       @AjustementSuiteTitre decimal(9,3)," & Environment.NewLine &
                  "       @TauxRemise decimal(5,3)," & Environment.NewLine &
                  "       @NumeroTiers varchar(16)," & Environment.NewLine &
                  "       @Destinataire1 varchar(38)," & Environment.NewLine &
                  "       @Destinataire2 varchar(38)," & Environment.NewLine &
                  "       @ComplAdresse varchar(38)," & Environment.NewLine &
                  "       @AdresseVoie varchar(100)," & Environment.NewLine &
                  "       @DistribSpeciale varchar(38)," & Environment.NewLine &
                  "       @CPostal varchar(10)," & Environment.NewLine &
                  "       @Commune varchar(100)," & Environment.NewLine &
                  "       @Pays varchar(100)," & Environment.NewLine &
                  "       @DiminutionHT decimal(8, 2)," & Environment.NewLine &
                  "       @DiminutionTVA decimal(8, 2)," & Environment.NewLine &
                  "       @DiminutionTTC decimal(8, 2)," & Environment.NewLine &
                  "       @TotalHT decimal(8, 2)," & Environment.NewLine &
                  "       @TotalTVA decimal(8, 2)," & Environment.NewLine &
                  "       @TotalTTC decimal(8, 2)," & Environment.NewLine &
                  "       @BellemexUserCreation varchar(20)" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "BEGIN" & Environment.NewLine &
                  "     IF (@MODE='I')" & Environment.NewLine &
                  "            BEGIN" & Environment.NewLine &
                  "     		DECLARE @NextNum smallint;" & Environment.NewLine &
                  "     		SELECT @NextNum =(SELECT Max(NumOrdre)" & Environment.NewLine &
                  "     	        	   		  FROM dbo.FAC_FACTURE" & Environment.NewLine &
                  "     				   		  WHERE ((CdOrganisme=@CdOrganisme) AND (Annee=@Annee))" & Environment.NewLine &
                  "               	             )" & Environment.NewLine &
                  "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine &
                  "            INSERT INTO dbo.FAC_FACTURE" & Environment.NewLine &
                  "                   (TypeTiers," & Environment.NewLine &
                  "                    Annee," & Environment.NewLine &
                  "                    NumOrdre," & Environment.NewLine &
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
                  "                    TauxRemise," & Environment.NewLine &
                  "       				NumeroTiers," & Environment.NewLine &
                  "       				Destinataire1," & Environment.NewLine &
                  "       				Destinataire2," & Environment.NewLine &
                  "       				ComplAdresse," & Environment.NewLine &
                  "       				AdresseVoie," & Environment.NewLine &
                  "       				DistribSpeciale," & Environment.NewLine &
                  "       				CPostal," & Environment.NewLine &
                  "       				Commune," & Environment.NewLine &
                  "       				Pays," & Environment.NewLine &
                  "                    DiminutionHT," & Environment.NewLine &
                  "                    DiminutionTVA," & Environment.NewLine &
                  "                    DiminutionTTC," & Environment.NewLine &
                  "                    TotalHT," & Environment.NewLine &
                  "                    TotalTVA," & Environment.NewLine &
                  "                    TotalTTC," & Environment.NewLine &
                  "                    BellemexUserCreation)" & Environment.NewLine &
                  "            VALUES" & Environment.NewLine &
                  "                   (@TypeTiers," & Environment.NewLine &
                  "                    @Annee," & Environment.NewLine &
                  "                    @NextNum + 1," & Environment.NewLine &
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
                  "                    @TauxRemise," & Environment.NewLine &
                  "       				@NumeroTiers," & Environment.NewLine &
                  "       				@Destinataire1," & Environment.NewLine &
                  "       				@Destinataire2," & Environment.NewLine &
                  "       				@ComplAdresse," & Environment.NewLine &
                  "       				@AdresseVoie," & Environment.NewLine &
                  "       				@DistribSpeciale," & Environment.NewLine &
                  "       				@CPostal," & Environment.NewLine &
                  "       				@Commune," & Environment.NewLine &
                  "       				@Pays," & Environment.NewLine &
                  "                    @DiminutionHT," & Environment.NewLine &
                  "                    @DiminutionTVA," & Environment.NewLine &
                  "                    @DiminutionTTC," & Environment.NewLine &
                  "                    @TotalHT," & Environment.NewLine &
                  "                    @TotalTVA," & Environment.NewLine &
                  "                    @TotalTTC," & Environment.NewLine &
                  "                    @BellemexUserCreation);" & Environment.NewLine &
                  "            SET @IdFacture = SCOPE_IDENTITY();" & Environment.NewLine &
                  "            END" & Environment.NewLine &
                  "     IF (@MODE='U')" & Environment.NewLine &
                  "            UPDATE dbo.FAC_FACTURE" & Environment.NewLine &
                  "            SET TypeTiers=@TypeTiers," & Environment.NewLine &
                  "                Annee=@Annee," & Environment.NewLine &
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
                  "                TauxRemise=@TauxRemise," & Environment.NewLine &
                  "       			NumeroTiers=@NumeroTiers," & Environment.NewLine &
                  "       			Destinataire1=@Destinataire1," & Environment.NewLine &
                  "       			Destinataire2=@Destinataire2," & Environment.NewLine &
                  "       			ComplAdresse=@ComplAdresse," & Environment.NewLine &
                  "       			AdresseVoie=@AdresseVoie," & Environment.NewLine &
                  "       			DistribSpeciale=@DistribSpeciale," & Environment.NewLine &
                  "       			CPostal=@CPostal," & Environment.NewLine &
                  "       			Commune=@Commune," & Environment.NewLine &
                  "       			Pays=@Pays," & Environment.NewLine &
                  "                DiminutionHT=@DiminutionHT," & Environment.NewLine &
                  "                DiminutionTVA=@DiminutionTVA," & Environment.NewLine &
                  "                DiminutionTTC=@DiminutionTTC," & Environment.NewLine &
                  "                TotalHT=@TotalHT," & Environment.NewLine &
                  "                TotalTVA=@TotalTVA," & Environment.NewLine &
                  "                TotalTTC=@TotalTTC," & Environment.NewLine &
                  "                BellemexUserCreation=@BellemexUserCreation" & Environment.NewLine &
                  "            WHERE IdFacture=@IdFacture;" & Environment.NewLine &
                  "     IF (@MODE='D')" & Environment.NewLine &
                  "            DELETE FROM dbo.FAC_FACTURE" & Environment.NewLine &
                  "            WHERE IdFacture = @IdFacture;" & Environment.NewLine &
                  "END")


        ' Inner joins keep only invoices whose type, origin and status exist under their
        ' REF_DIVERS codes and whose service and organisation exist. Any other invoice is missing
        ' from this view and from V_FAC_FACTURE_COTISATION. Statut is joined twice, once for the
        ' short label (FASTAC) and once for the long label (FASTAL). If a ValRef were repeated
        ' under one code, invoices would be repeated. The LEFT JOIN keeps invoices without a
        ' title, with NULL title columns.
        EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE" & Environment.NewLine &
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
                  "         p.CodePrestation," & Environment.NewLine &
                  "         p.CdCategorie AS CategoriePrestation," & Environment.NewLine &
                  "         p.LibPrestation," & Environment.NewLine &
                  "         RF_FATYFA.LibRef AS LibTypeFacture," & Environment.NewLine &
                  "         RF_FAORIG.LibRef AS LibOrigineCreation," & Environment.NewLine &
                  "         RF_FASTAL.LibRef AS LibStatutLong," & Environment.NewLine &
                  "         RF_FASTAC.LibRef AS LibStatutCourt," & Environment.NewLine &
                  "         o.CodeComptabilite," & Environment.NewLine &
                  "         o.LibelleCourt AS LibOrganismeNomCourt," & Environment.NewLine &
                  "         o.LibelleLong AS LibOrganismeNomLong," & Environment.NewLine &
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
                  "         f.BellemexUserCreation," & Environment.NewLine &
                  "         tit.CdComptabilite," & Environment.NewLine &
                  "         tit.Exercice," & Environment.NewLine &
                  "         tit.DtTitre," & Environment.NewLine &
                  "         tit.NumTitre," & Environment.NewLine &
                  "         tit.ResteAPayer AS ResteAPayerTitre," & Environment.NewLine &
                  "         tit.TotalTTC AS TotalTtcTitre," & Environment.NewLine &
                  "         tit.DtDerniereRelance," & Environment.NewLine &
                  "         tit.NiveauRelance" & Environment.NewLine &
                  "  FROM ((((((dbo.FAC_FACTURE f" & Environment.NewLine &
                  "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FATYFA') AS RF_FATYFA ON f.TypeFacture = RF_FATYFA.ValRef)" & Environment.NewLine &
                  "  INNER JOIN dbo.FAC_PRESTATIONS p ON f.CdPrestation = p.IdPrestation)" & Environment.NewLine &
                  "  LEFT JOIN dbo.FAC_MUSE_TITRE tit ON f.CdMuseTitre = tit.IdMuseTitre)" & Environment.NewLine &
                  "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FAORIG') AS RF_FAORIG ON f.OrigineCreation = RF_FAORIG.ValRef)" & Environment.NewLine &
                  "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAC') AS RF_FASTAC ON f.Statut = RF_FASTAC.ValRef)" & Environment.NewLine &
                  "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAL') AS RF_FASTAL ON f.Statut = RF_FASTAL.ValRef)" & Environment.NewLine &
                  "  INNER JOIN dbo.REF_ORGANISME o ON f.CdOrganisme = o.IdOrganisme;")

        ' Only invoices with a matching FAC_COMPL_COTISATION row appear, because of the inner
        ' join. Built on V_FAC_FACTURE, so it inherits that view's filtering and must be created
        ' after it. NbMvtTotal counts NULL movement counts as 0. TauxNotifElectronique is
        ' electronic movements over all movements. Example: 3 paper and 1 electronic give 0.25. A
        ' zero total returns 0 instead of dividing by zero. The decimal(5,0) conversion fails for
        ' counts of 100,000 or more. NbElementsVolaille is 0 when there are no poultry rows,
        ' because of the LEFT JOIN and ISNULL.
        EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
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
                  "         f.BellemexUserCreation," & Environment.NewLine &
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
                  "         c.DtMinAboNotifBovin," & Environment.NewLine &
                  "         c.AvecFactBouclesNaisBov," & Environment.NewLine &
                  "         c.AvecFactBouclesR2," & Environment.NewLine &
                  "         c.AvecFactBouclesN98," & Environment.NewLine &
                  "         c.NbBouclesN98," & Environment.NewLine &
                  "         c.AvecFactBouclesR2Conv," & Environment.NewLine &
                  "         c.NbBouclesR2Conv" & Environment.NewLine &
                  "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
                  "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
                  "  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & Environment.NewLine &
                  "             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                  "             GROUP BY CdComplCotisation) vol" & Environment.NewLine &
                  "  ON vol.CdComplCotisation = c.IdComplCotisation;")

        ' Reads FAC_FACTURE directly with only a LEFT JOIN, so unlike V_FAC_FACTURE it lists every
        ' invoice, with NULL NumTitre and DtTitre when there is no title.
        EnqueueWithInfo("CREATE VIEW dbo.V_FAC_VISU_FACTURE" & Environment.NewLine &
                  "WITH SCHEMABINDING" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "  SELECT fa.IdFacture," & Environment.NewLine &
                  "         fa.DtCreation," & Environment.NewLine &
                  "         fa.DtValeur," & Environment.NewLine &
                  "  	     fa.CdCommande," & Environment.NewLine &
                  "         fa.CdComplCotisation," & Environment.NewLine &
                  "  		 fa.TypeTiers," & Environment.NewLine &
                  "         fa.NumeroTiers," & Environment.NewLine &
                  "         fa.NumDetenteur," & Environment.NewLine &
                  "  		 fa.CdOrganisme," & Environment.NewLine &
                  "         fa.TypeFacture," & Environment.NewLine &
                  "         fa.NumOrdre," & Environment.NewLine &
                  "         fa.Annee," & Environment.NewLine &
                  "         fa.CdPrestation," & Environment.NewLine &
                  "         fa.Statut," & Environment.NewLine &
                  "         fa.TotalTTC," & Environment.NewLine &
                  "         fa.TotalPaye," & Environment.NewLine &
                  "         fa.ResteAPayer," & Environment.NewLine &
                  "         fa.DtMiseEnFact," & Environment.NewLine &
                  "         fa.CdDemandeFact," & Environment.NewLine &
                  "         fa.DtLimitePaiement," & Environment.NewLine &
                  "         fa.Annule," & Environment.NewLine &
                  "         fa.MoisCL," & Environment.NewLine &
                  "         ti.NumTitre," & Environment.NewLine &
                  "         ti.DtTitre" & Environment.NewLine &
                  "  FROM dbo.FAC_FACTURE fa" & Environment.NewLine &
                  "  LEFT JOIN dbo.FAC_MUSE_TITRE ti ON fa.CdMuseTitre=ti.IdMuseTitre;")
    End Sub

    ''' <summary>
    ''' Adds the lookup from an invoice to its opportunities through the key summary view.
    ''' </summary>
    Private Sub Append_OPPORTUNITY()
        ' Relies on V_FAC_FACTURE_RDO, so it is queued after that view is created. The equality
        ' join never matches the NULL-key row, so lines without a key bring no opportunity. A
        ' "_CVO" key matches only an opportunity whose OppCleRdo carries the same suffix. Each
        ' view row is a distinct key for the invoice, so an opportunity is repeated only if
        ' several of its rows share that OppCleRdo.
        EnqueueWithInfo("CREATE PROCEDURE octave.sp_getcol_OPPORTUNITY_CdFacture" & Environment.NewLine &
                  "       @CdFacture int" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "BEGIN" & Environment.NewLine &
                  "     SELECT op.*" & Environment.NewLine &
                  "     FROM octave.OPPORTUNITY op" & Environment.NewLine &
                  "     INNER JOIN dbo.V_FAC_FACTURE_RDO rd" & Environment.NewLine &
                  "     ON (rd.BellemexCleRDO = op.OppCleRdo)" & Environment.NewLine &
                  "     WHERE rd.IdFacture=@CdFacture" & Environment.NewLine &
                  "     ORDER BY op.OppCleRdo ASC;" & Environment.NewLine &
                  "END")
    End Sub
End Class
End Namespace
