Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
    ''' <summary>
    ''' Queues the SQL that moves the schema from version 1 to 2. The text is joined with
    ''' Environment.NewLine so the stored view and procedure definitions keep their line breaks and
    ''' inline comments.
    ''' </summary>
    Friend NotInheritable Class Version0001To0002Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Hands the base class a worker from EdeDataWorker.NewInstance, a newly built
        ''' EdeDataChecker and the version pair. The constructor takes no arguments, so every
        ''' instance of this updater is configured the same way, and callers cannot supply their own
        ''' worker or checker.
        ''' </summary>
        Public Sub New()
            ' The 1 and 2 match the version pair in the class name.
            MyBase.New(EdeDataWorker.NewInstance(),
                New EdeDataChecker(),
                1,
                2)
        End Sub

        ''' <summary>
        ''' The steps run in this order so that GEN.Nom and the altered views exist before the
        ''' procedures that use them are created.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Created first, because nothing else in this update reads the gds views.
            CreationVuesGds()
            ' Uses ALTER VIEW and ALTER PROCEDURE, which need belterex.V_CheptelAsTiers_DernierDet
            ' and belterex.sp_SPTBCH_VS_GEN to exist already in the version 1 database; these
            ' statements fail if those objects are missing. MajEditionElements, the next-but-one
            ' call, also depends on this step: each procedure it creates joins
            ' V_CheptelAsTiers_DernierDet and selects its columns.
            MajBelterexElements()
            ' Alters only ede.V_ClientAsTiers, and no statement queued in this class reads that
            ' view, so this call can sit anywhere in the sequence. The view must already exist,
            ' because ALTER VIEW does not create it.
            MajTiersElements()
            ' The procedure created here reads INTER_SERVICES.dbo.V_FAC_FACTURE and belterex.MVT
            ' directly, not gds.V_FAC_FACTURE. It therefore does not depend on CreationVuesGds or
            ' on the belterex changes, and its position among these calls does not matter.
            MajFacturationElements()
            ' Every procedure this step creates joins belterex.V_CheptelAsTiers_DernierDet, so
            ' placing it after MajBelterexElements means each one is created against the altered
            ' view. The procedures also read stats, belterex and ede objects that no statement in
            ' this class creates, so those objects must already be in the database.
            MajEditionElements()
            ' Runs last; its procedures read belterex.V_CheptelAsTiers_DernierDet as altered in
            ' MajBelterexElements.
            MajProcessElements()
        End Sub

        ''' <summary>
        ''' Creates six views in the gds schema over INTER_SERVICES.dbo objects, each filtered to
        ''' CdOrganisme 'GDS67'. They use plain CREATE VIEW with no drop first, so running this
        ''' again on a database that already has any of them fails at that statement. The line
        ''' totals multiply quantity by unit price and then by the rate. For example, NbElement 3,
        ''' MontantUnitHT 10 and TauxTVA 0.2 give TotalHT 30, TotalTVA 6 and TotalTTC 36, each
        ''' converted to money. The two views that use TOP(100000) with ORDER BY return at most
        ''' 100000 rows. A caller that selects from them without its own ORDER BY gets no guaranteed
        ''' order.
        ''' </summary>
        Private Sub CreationVuesGds()
            ' The three-part names tie these views to the INTER_SERVICES database on the same
            ' server. CREATE VIEW resolves those objects, so that database must be reachable when
            ' this runs.
            EnqueueWithInfo("CREATE VIEW gds.V_FAC_ARTICLE" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT INTER_SERVICES.dbo.FAC_ARTICLE.CdFacture," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_ARTICLE.IdArticle," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_ARTICLE.NbElement," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.Libelle," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.MontantUnitHT," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.TauxTVA," & Environment.NewLine &
                            "         CONVERT(money,(INTER_SERVICES.dbo.FAC_ARTICLE.NbElement*INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.MontantUnitHT)) AS TotalHT," & Environment.NewLine &
                            "         CONVERT(money,((INTER_SERVICES.dbo.FAC_ARTICLE.NbElement*INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.MontantUnitHT)*INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.TauxTVA)) AS TotalTVA," & Environment.NewLine &
                            "         CONVERT(money,((INTER_SERVICES.dbo.FAC_ARTICLE.NbElement*INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.MontantUnitHT)+((INTER_SERVICES.dbo.FAC_ARTICLE.NbElement*INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.MontantUnitHT)*INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.TauxTVA))) AS TotalTTC," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_ARTICLE.Observations," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.IdTarifArticle," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES.IdReference," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES.LibReference," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE.IdCategorie," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE.LibCategorie" & Environment.NewLine &
                            "  FROM INTER_SERVICES.dbo.FAC_FACTURE" & Environment.NewLine &
                            "  INNER JOIN (INTER_SERVICES.dbo.FAC_ARTICLE" & Environment.NewLine &
                            "  INNER JOIN ((INTER_SERVICES.dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
                            "  INNER JOIN INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES ON (INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.CdCategorie = INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES.CdCategorie) AND (INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.CdOrganisme = INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES.CdOrganisme) AND (INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.CdReference = INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES.IdReference))" & Environment.NewLine &
                            "  INNER JOIN INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE ON (INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES.CdOrganisme = INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE.CdOrganisme) AND (INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES.CdCategorie = INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE.IdCategorie))" & Environment.NewLine &
                            "  ON INTER_SERVICES.dbo.FAC_ARTICLE.CdTarifArticle = INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.IdTarifArticle)" & Environment.NewLine &
                            "  ON INTER_SERVICES.dbo.FAC_FACTURE.IDFacture = INTER_SERVICES.dbo.FAC_ARTICLE.CdFacture" & Environment.NewLine &
                            "  WHERE INTER_SERVICES.dbo.FAC_FACTURE.CdOrganisme='GDS67';")

            ' The inner query keeps IDArticle, Libelle and the other per-article columns, so PIVOT
            ' groups on all of them and still yields one row per article. The outer SUM with GROUP
            ' BY CdFacture is what folds those rows into one row per invoice. Do not drop it.
            EnqueueWithInfo("CREATE VIEW gds.V_FAC_REPARTITION_ARTICLES" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT CdFacture," & Environment.NewLine &
                            "       SUM([GLOBAL]) AS TarifGlobal," & Environment.NewLine &
                            "       SUM([GDS]) AS PartGDS," & Environment.NewLine &
                            "       SUM([ASDA]) AS PartASDA," & Environment.NewLine &
                            "       SUM([FDSEA]) AS PartFDSEA," & Environment.NewLine &
                            "       SUM([EDE]) AS PartEDE," & Environment.NewLine &
                            "       SUM([CASOL]) AS PartCaisseSolidarite," & Environment.NewLine &
                            "       SUM([REMCOTFORF]) AS RemiseCotForfaitaire" & Environment.NewLine &
                            "  FROM" & Environment.NewLine &
                            "  (SELECT art.CdFacture," & Environment.NewLine &
                            "       art.IDArticle," & Environment.NewLine &
                            "       art.NbElement," & Environment.NewLine &
                            "       tarif.Libelle," & Environment.NewLine &
                            "       tarif.MontantUnitHT," & Environment.NewLine &
                            "       tarif.TauxTVA," & Environment.NewLine &
                            "       CONVERT(money,(art.NbElement*tarif.MontantUnitHT)) AS TotalHT," & Environment.NewLine &
                            "       CONVERT(money,((art.NbElement*tarif.MontantUnitHT)*tarif.TauxTVA)) AS TotalTVA," & Environment.NewLine &
                            "       CONVERT(money,((art.NbElement*tarif.MontantUnitHT)+((art.NbElement*tarif.MontantUnitHT)*tarif.TauxTVA))) AS TotalTTC," & Environment.NewLine &
                            "       art.Observations," & Environment.NewLine &
                            "       art.LieNbBovins," & Environment.NewLine &
                            "       tarif.CdOrganisme," & Environment.NewLine &
                            "       tarif.CdCategorie," & Environment.NewLine &
                            "       tarif.CdReference" & Environment.NewLine &
                            "  FROM INTER_SERVICES.dbo.FAC_ARTICLE art INNER JOIN INTER_SERVICES.dbo.FAC_TARIF_ARTICLE tarif ON art.CdTarifArticle = tarif.IDTarifArticle" & Environment.NewLine &
                            "  WHERE tarif.CdOrganisme='GDS67'" & Environment.NewLine &
                            "  ) AS Articles" & Environment.NewLine &
                            "  PIVOT (SUM([TotalTTC]) FOR CdReference IN ([GLOBAL], [GDS], [ASDA], [FDSEA], [EDE], [CASOL], [REMCOTFORF])) AS ArticleRefs" & Environment.NewLine &
                            "  GROUP BY CdFacture;")

            ' This view reads gds.V_FAC_REPARTITION_ARTICLES, so it must be created after that
            ' view. Keep the enqueue order of these two statements.
            EnqueueWithInfo("CREATE VIEW gds.V_FAC_BORDEREAU" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT TOP(100000)" & Environment.NewLine &
                            "         bord.IDBordereau," & Environment.NewLine &
                            "         bord.Annee," & Environment.NewLine &
                            "         bord.NumOrdre," & Environment.NewLine &
                            "         bord.TypeBordereau," & Environment.NewLine &
                            "         bord.LibTypeBordereau," & Environment.NewLine &
                            "         bord.DtEmission," & Environment.NewLine &
                            "         bord.DtValidation," & Environment.NewLine &
                            "         bord.IdPrestation," & Environment.NewLine &
                            "         bord.CodePrestation," & Environment.NewLine &
                            "         bord.LibPrestation," & Environment.NewLine &
                            "         bord.MontantTotal," & Environment.NewLine &
                            "         bord.NbPaiements," & Environment.NewLine &
                            "         RepartitionTotal.TotalTarifGlobal," & Environment.NewLine &
                            "         RepartitionTotal.TotalPartGDS," & Environment.NewLine &
                            "         RepartitionTotal.TotalPartASDA," & Environment.NewLine &
                            "         RepartitionTotal.TotalPartFDSEA," & Environment.NewLine &
                            "         RepartitionTotal.TotalPartEDE," & Environment.NewLine &
                            "         RepartitionTotal.TotalPartCaisseSolidarite," & Environment.NewLine &
                            "         RepartitionTotal.TotalRemiseCotForfaitaire" & Environment.NewLine &
                            "  FROM INTER_SERVICES.dbo.V_FAC_BORDEREAU bord" & Environment.NewLine &
                            "  INNER JOIN" & Environment.NewLine &
                            "  (SELECT paiement.CdBordereau," & Environment.NewLine &
                            "          Sum(gds.V_FAC_REPARTITION_ARTICLES.TarifGlobal) AS TotalTarifGlobal," & Environment.NewLine &
                            "          Sum(gds.V_FAC_REPARTITION_ARTICLES.PartGDS) AS TotalPartGDS," & Environment.NewLine &
                            "          Sum(gds.V_FAC_REPARTITION_ARTICLES.PartASDA) AS TotalPartASDA," & Environment.NewLine &
                            "          Sum(gds.V_FAC_REPARTITION_ARTICLES.PartFDSEA) AS TotalPartFDSEA," & Environment.NewLine &
                            "          Sum(gds.V_FAC_REPARTITION_ARTICLES.PartEDE) AS TotalPartEDE," & Environment.NewLine &
                            "          Sum(gds.V_FAC_REPARTITION_ARTICLES.PartCaisseSolidarite) AS TotalPartCaisseSolidarite," & Environment.NewLine &
                            "          Sum(gds.V_FAC_REPARTITION_ARTICLES.RemiseCotForfaitaire) AS TotalRemiseCotForfaitaire" & Environment.NewLine &
                            "   FROM INTER_SERVICES.dbo.FAC_PAIEMENT paiement" & Environment.NewLine &
                            "   INNER JOIN gds.V_FAC_REPARTITION_ARTICLES" & Environment.NewLine &
                            "   ON paiement.CdFacture = gds.V_FAC_REPARTITION_ARTICLES.CdFacture" & Environment.NewLine &
                            "   GROUP BY paiement.CdBordereau" & Environment.NewLine &
                            "  ) AS RepartitionTotal" & Environment.NewLine &
                            "  ON bord.IDBordereau = RepartitionTotal.CdBordereau" & Environment.NewLine &
                            "  WHERE bord.CdOrganisme='GDS67'" & Environment.NewLine &
                            "  ORDER BY bord.Annee," & Environment.NewLine &
                            "           bord.NumOrdre;")

            ' Same columns as the source view, restricted to one organisation. Cancelled invoices
            ' and invoices not yet billed are included.
            EnqueueWithInfo("CREATE VIEW gds.V_FAC_FACTURE" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT INTER_SERVICES.dbo.V_FAC_FACTURE.IdFacture," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.CpTiers," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NumTiers," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NumOrdre," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Annee," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.TypeFacture," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.LibTypeFacture," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.CdPrestation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.CodePrestation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.CategoriePrestation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.LibPrestation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Civilite," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Nom," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Adresse," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Adresse2," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.CodePostal," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Ville," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.DtCreation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.UserCreation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.OrigineCreation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.LibOrigineCreation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.DtMiseEnFact," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.DtLimitePaiement," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Statut," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.LibStatutLong," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.LibStatutCourt," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Annule," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.DtAnnulation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.UserAnnulation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.MotifAnnulation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.DtEditLivreBovin," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Categorie," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NbPages," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NbBovins," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.AdhEstElevage," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.SectCL," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NbMvtPapier," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NbMvtElectronique," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NbMvtIgnore," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NbArticles," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.FactureHT," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.FactureTVA," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.FactureTTC," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NbPaiements," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.DerniereDatePaiement," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.TotalPaye," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.ResteAPayer," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Observations" & Environment.NewLine &
                            "FROM INTER_SERVICES.dbo.V_FAC_FACTURE" & Environment.NewLine &
                            "WHERE INTER_SERVICES.dbo.V_FAC_FACTURE.CdOrganisme='GDS67';")

            ' The column list matches gds.V_FAC_FACTURE; only the Annule and DtMiseEnFact
            ' conditions differ. Keep both lists aligned when a column changes.
            EnqueueWithInfo("CREATE VIEW gds.V_FAC_FACTURE_ACTIVES" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT INTER_SERVICES.dbo.V_FAC_FACTURE.IdFacture," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.CpTiers," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NumTiers," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NumOrdre," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Annee," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.TypeFacture," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.LibTypeFacture," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.CdPrestation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.CodePrestation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.CategoriePrestation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.LibPrestation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Civilite," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Nom," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Adresse," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Adresse2," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.CodePostal," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Ville," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.DtCreation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.UserCreation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.OrigineCreation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.LibOrigineCreation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.DtMiseEnFact," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.DtLimitePaiement," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Statut," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.LibStatutLong," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.LibStatutCourt," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Annule," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.DtAnnulation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.UserAnnulation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.MotifAnnulation," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.DtEditLivreBovin," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Categorie," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NbPages," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NbBovins," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.AdhEstElevage," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.SectCL," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NbMvtPapier," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NbMvtElectronique," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NbMvtIgnore," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NbArticles," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.FactureHT," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.FactureTVA," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.FactureTTC," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.NbPaiements," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.DerniereDatePaiement," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.TotalPaye," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.ResteAPayer," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.V_FAC_FACTURE.Observations" & Environment.NewLine &
                            "FROM INTER_SERVICES.dbo.V_FAC_FACTURE" & Environment.NewLine &
                            "WHERE INTER_SERVICES.dbo.V_FAC_FACTURE.CdOrganisme='GDS67'" & Environment.NewLine &
                            "  AND INTER_SERVICES.dbo.V_FAC_FACTURE.Annule=0" & Environment.NewLine &
                            "  AND INTER_SERVICES.dbo.V_FAC_FACTURE.DtMiseEnFact Is Not NULL;")

            ' Lists every tariff period, not only current ones. Callers wanting today's price must
            ' filter on DtDebValidite and DtFinValidite themselves.
            EnqueueWithInfo("CREATE VIEW gds.V_FAC_TARIF" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT TOP(100000)" & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE.IdCategorie," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE.LibCategorie," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES.IDReference," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES.LibReference," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.IdTarifArticle," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.Libelle," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.MontantUnitHT," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.TauxTVA," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.DtDebValidite," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.DtFinValidite" & Environment.NewLine &
                            "FROM (INTER_SERVICES.dbo.FAC_TARIF_ARTICLE INNER JOIN INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES ON (INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.CdCategorie = INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES.CdCategorie) AND (INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.CdOrganisme = INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES.CdOrganisme) AND (INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.CdReference = INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES.IdReference)) INNER JOIN INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE ON (INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES.CdOrganisme = INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE.CdOrganisme) AND (INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES.CdCategorie = INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE.IdCategorie)" & Environment.NewLine &
                            "WHERE INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.CdOrganisme='GDS67'" & Environment.NewLine &
                            "ORDER BY INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE.IdCategorie," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES.IdReference," & Environment.NewLine &
                            "         INTER_SERVICES.dbo.FAC_TARIF_ARTICLE.DtDebValidite;")
        End Sub

        Private Sub MajBelterexElements()
            ' SQL Server refuses ALTER COLUMN on a column that an index depends on. The index must
            ' be dropped first, then the type changed, then the index recreated under the same
            ' name.
            EnqueueDropIndex("belterex.DAB", "DAB_idx3", True)
            ' Every stored TDateEdit value must convert to datetime, otherwise the statement
            ' fails. No NULL or NOT NULL is given, so the column's nullability follows the
            ' session's ANSI null default.
            Enqueue("ALTER TABLE [belterex].[DAB] ALTER COLUMN [TDateEdit] datetime;")
            ' Recreated on the same single column as the index dropped above. Keep the name
            ' identical so later drops by name still find it.
            EnqueueCreateIndex("belterex.DAB", "DAB_idx3", "TDateEdit", "INDEX")

            ' The existence test makes this step work whether or not Nom is already present. Any
            ' data held in an existing Nom column is discarded when it is dropped and re-added.
            Enqueue("IF EXISTS (SELECT * FROM dbo.syscolumns WHERE id = OBJECT_ID(N'[belterex].[GEN]') AND name='Nom') ALTER TABLE [belterex].[GEN] DROP COLUMN [Nom];")
            ' Nom must exist before the ALTER PROCEDURE below runs, because that procedure inserts
            ' into it. Its varchar(10) width matches the @Nom parameter.
            Enqueue("ALTER TABLE [belterex].[GEN] ADD [Nom] varchar(10) NULL;")

            ' No parameter has a default, so callers must pass all 34, including the new trailing
            ' @Nom. Callers that pass parameters by position must add @Nom last.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_VS_GEN" & Environment.NewLine &
                            "       @CTranspl char(1)," & Environment.NewLine &
                            "       @TDNaiss varchar(10)," & Environment.NewLine &
                            "       @CAvort char(1)," & Environment.NewLine &
                            "       @CondVel char(1)," & Environment.NewLine &
                            "       @CJume char(1)," & Environment.NewLine &
                            "       @PoidNais smallint," & Environment.NewLine &
                            "       @CodRacInit1 char(2)," & Environment.NewLine &
                            "       @PdsRacInit1 smallint," & Environment.NewLine &
                            "       @CodRacInit2 char(2)," & Environment.NewLine &
                            "       @PdsRacInit2 smallint," & Environment.NewLine &
                            "       @NomMerePor varchar(10)," & Environment.NewLine &
                            "       @NomMere varchar(10)," & Environment.NewLine &
                            "       @NomPere varchar(10)," & Environment.NewLine &
                            "       @CPNumMerePor varchar(2)," & Environment.NewLine &
                            "       @NumMerePor varchar(12)," & Environment.NewLine &
                            "       @CPNumMere varchar(2)," & Environment.NewLine &
                            "       @NumMere varchar(12)," & Environment.NewLine &
                            "       @CPNumPere varchar(2)," & Environment.NewLine &
                            "       @NumPere varchar(12)," & Environment.NewLine &
                            "       @CPBovin char(2)," & Environment.NewLine &
                            "       @Bovin varchar(12)," & Environment.NewLine &
                            "       @RacMerePor varchar(2)," & Environment.NewLine &
                            "       @RacPere varchar(2)," & Environment.NewLine &
                            "       @RgVel smallint," & Environment.NewLine &
                            "       @Race char(2)," & Environment.NewLine &
                            "       @Sexe char(1)," & Environment.NewLine &
                            "       @CPNaisseur varchar(2)," & Environment.NewLine &
                            "       @Naisseur varchar(12)," & Environment.NewLine &
                            "       @IndEcbCert varchar(1)," & Environment.NewLine &
                            "       @CodOrga char(4)," & Environment.NewLine &
                            "       @CPGPM varchar(2)," & Environment.NewLine &
                            "       @NumGPM varchar(12)," & Environment.NewLine &
                            "       @NomGPM varchar(10)," & Environment.NewLine &
                            "       @Nom varchar(10)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@CTranspl is null) SET @CTranspl='0';" & Environment.NewLine &
                            "     IF (@CAvort is null) SET @CAvort='0';" & Environment.NewLine &
                            "     IF (@CJume is null) SET @CJume='0';" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.GEN" & Environment.NewLine &
                            "           (CTranspl," & Environment.NewLine &
                            "            TDNaiss," & Environment.NewLine &
                            "            CAvort," & Environment.NewLine &
                            "            CondVel," & Environment.NewLine &
                            "            CJume," & Environment.NewLine &
                            "            PoidNais," & Environment.NewLine &
                            "            CodRacInit1," & Environment.NewLine &
                            "            PdsRacInit1," & Environment.NewLine &
                            "            CodRacInit2," & Environment.NewLine &
                            "            PdsRacInit2," & Environment.NewLine &
                            "            NomMerePor," & Environment.NewLine &
                            "            NomMere," & Environment.NewLine &
                            "            NomPere," & Environment.NewLine &
                            "            CPNumMerePor," & Environment.NewLine &
                            "            NumMerePor," & Environment.NewLine &
                            "            CPNumMere," & Environment.NewLine &
                            "            NumMere," & Environment.NewLine &
                            "            CPNumPere," & Environment.NewLine &
                            "            NumPere," & Environment.NewLine &
                            "            CPBovin," & Environment.NewLine &
                            "            Bovin," & Environment.NewLine &
                            "            RacMerePor," & Environment.NewLine &
                            "            RacPere," & Environment.NewLine &
                            "            RgVel," & Environment.NewLine &
                            "            Race," & Environment.NewLine &
                            "            Sexe," & Environment.NewLine &
                            "            CPNaisseur," & Environment.NewLine &
                            "            Naisseur," & Environment.NewLine &
                            "            IndEcbCert," & Environment.NewLine &
                            "            CodOrga," & Environment.NewLine &
                            "            CPGPM," & Environment.NewLine &
                            "            NumGPM," & Environment.NewLine &
                            "            NomGPM," & Environment.NewLine &
                            "            Nom)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "           (@CTranspl," & Environment.NewLine &
                            "            CONVERT(datetime, @TDNaiss, 102)," & Environment.NewLine &
                            "            @CAvort," & Environment.NewLine &
                            "            @CondVel," & Environment.NewLine &
                            "            @CJume," & Environment.NewLine &
                            "            @PoidNais," & Environment.NewLine &
                            "            @CodRacInit1," & Environment.NewLine &
                            "            @PdsRacInit1," & Environment.NewLine &
                            "            @CodRacInit2," & Environment.NewLine &
                            "            @PdsRacInit2," & Environment.NewLine &
                            "            @NomMerePor," & Environment.NewLine &
                            "            @NomMere," & Environment.NewLine &
                            "            @NomPere," & Environment.NewLine &
                            "            @CPNumMerePor," & Environment.NewLine &
                            "            @NumMerePor," & Environment.NewLine &
                            "            @CPNumMere," & Environment.NewLine &
                            "            @NumMere," & Environment.NewLine &
                            "            @CPNumPere," & Environment.NewLine &
                            "            @NumPere," & Environment.NewLine &
                            "            @CPBovin," & Environment.NewLine &
                            "            RTRIM(@Bovin)," & Environment.NewLine &
                            "            @RacMerePor," & Environment.NewLine &
                            "            @RacPere," & Environment.NewLine &
                            "            @RgVel," & Environment.NewLine &
                            "            @Race," & Environment.NewLine &
                            "            @Sexe," & Environment.NewLine &
                            "            @CPNaisseur," & Environment.NewLine &
                            "            @Naisseur," & Environment.NewLine &
                            "            @IndEcbCert," & Environment.NewLine &
                            "            @CodOrga," & Environment.NewLine &
                            "            @CPGPM," & Environment.NewLine &
                            "            @NumGPM," & Environment.NewLine &
                            "            @NomGPM," & Environment.NewLine &
                            "            @Nom);" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' For each PaysTiers and NumTiers with TypeTiers '1', only the row with the latest
            ' DtDebutActivite is kept. If two rows share that latest date, both are returned and
            ' the tiers appears twice.
            EnqueueWithInfo("ALTER VIEW belterex.V_CheptelAsTiers_DernierDet" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT Chept.TypeTiers," & Environment.NewLine &
                            "         Chept.PaysTiers," & Environment.NewLine &
                            "         Chept.NumTiers," & Environment.NewLine &
                            "         Chept.DtDebutActivite," & Environment.NewLine &
                            "         Chept.DtFinActivite," & Environment.NewLine &
                            "         Chept.Civilite," & Environment.NewLine &
                            "         Chept.Nom," & Environment.NewLine &
                            "         Chept.Adresse," & Environment.NewLine &
                            "         Chept.Adresse2," & Environment.NewLine &
                            "         Chept.CPostal," & Environment.NewLine &
                            "         Chept.Commune," & Environment.NewLine &
                            "         Chept.Tel1," & Environment.NewLine &
                            "         Chept.Tel2," & Environment.NewLine &
                            "         Chept.Fax," & Environment.NewLine &
                            "         Chept.Detenteur," & Environment.NewLine &
                            "         Chept.CdBdChab67," & Environment.NewLine &
                            "         Chept.NumCompta," & Environment.NewLine &
                            "         Chept.NumSiren," & Environment.NewLine &
                            "         Chept.CategorieCheptelBovin" & Environment.NewLine &
                            "        FROM ((SELECT innerChep.PaysTiers," & Environment.NewLine &
                            "                     innerChep.NumTiers," & Environment.NewLine &
                            "                     Max(innerChep.DtDebutActivite) AS MaxDeDtDebutActivite" & Environment.NewLine &
                            "              FROM INTER_SERVICES.dbo.TIERS innerChep" & Environment.NewLine &
                            "              WHERE innerChep.TypeTiers='1'" & Environment.NewLine &
                            "              GROUP BY innerChep.PaysTiers," & Environment.NewLine &
                            "              innerChep.NumTiers) AS MaxDet" & Environment.NewLine &
                            "        INNER JOIN INTER_SERVICES.dbo.TIERS Chept" & Environment.NewLine &
                            "        ON (MaxDet.PaysTiers = Chept.PaysTiers)" & Environment.NewLine &
                            "        AND (MaxDet.NumTiers = Chept.NumTiers)" & Environment.NewLine &
                            "        AND (MaxDet.MaxDeDtDebutActivite = Chept.DtDebutActivite)" & Environment.NewLine &
                            "        AND (Chept.TypeTiers='1'));")
        End Sub

        ''' <summary>
        ''' Unlike the herd view, every row with TypeTiers '2' is returned, not only the latest per
        ''' tiers, so one tiers can appear several times.
        ''' </summary>
        Private Sub MajTiersElements()
            ' Returns the same 19 columns in the same order as
            ' belterex.V_CheptelAsTiers_DernierDet, so code that reads either view gets one tiers
            ' shape. There is no filter on DtFinActivite, so tiers whose activity has ended are
            ' still listed. Keep both column lists aligned if one changes.
            EnqueueWithInfo("ALTER VIEW ede.V_ClientAsTiers" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT CliEde.TypeTiers," & Environment.NewLine &
                            "         CliEde.PaysTiers," & Environment.NewLine &
                            "         CliEde.NumTiers," & Environment.NewLine &
                            "         CliEde.DtDebutActivite," & Environment.NewLine &
                            "         CliEde.DtFinActivite," & Environment.NewLine &
                            "         CliEde.Civilite," & Environment.NewLine &
                            "         CliEde.Nom," & Environment.NewLine &
                            "         CliEde.Adresse," & Environment.NewLine &
                            "         CliEde.Adresse2," & Environment.NewLine &
                            "         CliEde.CPostal," & Environment.NewLine &
                            "         CliEde.Commune," & Environment.NewLine &
                            "         CliEde.Tel1," & Environment.NewLine &
                            "         CliEde.Tel2," & Environment.NewLine &
                            "         CliEde.Fax," & Environment.NewLine &
                            "         CliEde.Detenteur," & Environment.NewLine &
                            "         CliEde.CdBdChab67," & Environment.NewLine &
                            "         CliEde.NumCompta," & Environment.NewLine &
                            "         CliEde.NumSiren," & Environment.NewLine &
                            "         CliEde.CategorieCheptelBovin" & Environment.NewLine &
                            "   FROM INTER_SERVICES.dbo.TIERS CliEde" & Environment.NewLine &
                            "   WHERE CliEde.TypeTiers='2';")
        End Sub

        Private Sub MajFacturationElements()
            ' Removes the old procedure name. The new name created below is not dropped first, so
            ' it must not already exist when this runs.
            EnqueueDropProcedure("ede.sp_verif_cotisation_extraite", False)

            ' NULL flags are turned into 0, so a flag left NULL excludes its group of rows.
            ' Passing all three as 0 or NULL returns nothing.
            EnqueueWithInfo("CREATE PROCEDURE ede.sp_verif_cotisation_bovine_extraite" & Environment.NewLine &
                            "       @AnneeCotisation char(2)," & Environment.NewLine &
                            "       @DtFinLivre datetime," & Environment.NewLine &
                            "       @CotisOK bit," & Environment.NewLine &
                            "       @CotisMaisCheptVide bit," & Environment.NewLine &
                            "       @CotisCalcDifNb bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Mise à 0 des valeurs nulles */" & Environment.NewLine &
                            "     IF (@CotisOK is NULL) SELECT @CotisOK=0;" & Environment.NewLine &
                            "     IF (@CotisMaisCheptVide is NULL) SELECT @CotisMaisCheptVide=0;" & Environment.NewLine &
                            "     IF (@CotisCalcDifNb is NULL) SELECT @CotisCalcDifNb=0;" & Environment.NewLine &
                            Environment.NewLine &
                            "     WITH" & Environment.NewLine &
                            "     tmpCotExtraite /* Recherche des cotisations extraites et non mises en facturation */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM INTER_SERVICES.dbo.V_FAC_FACTURE" & Environment.NewLine &
                            "         WHERE ((Annee=@AnneeCotisation)" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (CategoriePrestation='COBOV')" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (DtMiseEnFact is Null)" & Environment.NewLine &
                            "               )" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmpAvecEffectif /* Rajout de l'effectif calculé à @DtFinLivre */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT tmpCotExtraite.*," & Environment.NewLine &
                            "                Effect.NbBovinsCalcule" & Environment.NewLine &
                            "         FROM (" & Environment.NewLine &
                            "               SELECT belterex.MVT.Cheptel," & Environment.NewLine &
                            "                      Count(belterex.MVT.Bovin) AS NbBovinsCalcule" & Environment.NewLine &
                            "               FROM belterex.MVT" & Environment.NewLine &
                            "               WHERE ((belterex.MVT.TDentree<=@DtFinLivre)" & Environment.NewLine &
                            "                      AND" & Environment.NewLine &
                            "                      ((belterex.MVT.TDsortie Is Null) OR (belterex.MVT.TDsortie>@DtFinLivre))" & Environment.NewLine &
                            "                     )" & Environment.NewLine &
                            "               GROUP BY belterex.MVT.Cheptel" & Environment.NewLine &
                            "              ) AS Effect" & Environment.NewLine &
                            "         RIGHT JOIN tmpCotExtraite" & Environment.NewLine &
                            "         ON (TmpCotExtraite.NumTiers = Effect.Cheptel)" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmpAvecEffectifDtJour /* Rajout de l'effectif à la date du jour */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT tmpAvecEffectif.*," & Environment.NewLine &
                            "                EffectDtJour.NbBovinsDtJour" & Environment.NewLine &
                            "         FROM (" & Environment.NewLine &
                            "               SELECT belterex.MVT.Cheptel," & Environment.NewLine &
                            "                      Count(belterex.MVT.Bovin) AS NbBovinsDtJour" & Environment.NewLine &
                            "               FROM belterex.MVT" & Environment.NewLine &
                            "               WHERE belterex.MVT.TDsortie Is Null" & Environment.NewLine &
                            "               GROUP BY belterex.MVT.Cheptel" & Environment.NewLine &
                            "              ) AS EffectDtJour" & Environment.NewLine &
                            "         RIGHT JOIN tmpAvecEffectif" & Environment.NewLine &
                            "         ON (tmpAvecEffectif.NumTiers = EffectDtJour.Cheptel)" & Environment.NewLine &
                            "        )" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM tmpAvecEffectifDtJour" & Environment.NewLine &
                            "     WHERE (((@CotisOK=1) AND (NbBovins=NbBovinsCalcule) AND (NbBovinsDtJour is not NULL))" & Environment.NewLine &
                            "            OR" & Environment.NewLine &
                            "            ((@CotisMaisCheptVide=1) AND (NbBovinsDtJour is NULL))" & Environment.NewLine &
                            "            OR" & Environment.NewLine &
                            "            ((@CotisCalcDifNb=1) AND (NbBovins<>NbBovinsCalcule) AND (NbBovinsDtJour is not NULL))" & Environment.NewLine &
                            "           );" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub

        Private Sub MajEditionElements()
            ' Dropping and recreating a procedure discards the permissions granted on it. No grant
            ' is queued in this class.
            EnqueueDropProcedure("ede.sp_cherche_edit_masse_bon_commande_bovin_pretabule", False)

            ' The two rules are exclusive through TauxStockRestant (at most 20 against above 20),
            ' so a herd matches at most one. Rule 2 requires StockTotal equal to 1 and two to four
            ' births over twelve months.
            EnqueueWithInfo("CREATE PROCEDURE ede.sp_cherche_edit_masse_bon_commande_bovin_pretabule" & Environment.NewLine &
                            "      @AdhCPL bit," & Environment.NewLine &
                            "      @AdhCPV bit," & Environment.NewLine &
                            "      @AdhHCP bit," & Environment.NewLine &
                            "      @AdhCPLV bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Initialisation de la date limite du dernier bon envoyé (J - 6 mois)" & Environment.NewLine &
                            "  DECLARE @DtLimiteDernierBonCommande datetime;" & Environment.NewLine &
                            "  SELECT @DtLimiteDernierBonCommande = DATEADD(month,-6,GETDATE());" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Requête d'extraction des cheptels au format <tiers>" & Environment.NewLine &
                            "  WITH" & Environment.NewLine &
                            "  tmp_Selection" & Environment.NewLine &
                            "  AS (" & Environment.NewLine &
                            "      SELECT Chept.*" & Environment.NewLine &
                            "      FROM stats.V_ETAT_STOCK_N98" & Environment.NewLine &
                            "      INNER JOIN belterex.V_CheptelAsTiers_DernierDet Chept" & Environment.NewLine &
                            "      ON Chept.NumTiers=stats.V_ETAT_STOCK_N98.Cheptel" & Environment.NewLine &
                            "      WHERE (" & Environment.NewLine &
                            "             (/* Règle 1 : Cheptels avec femelles de plus de 1 an" & Environment.NewLine &
                            "                                     des naissances les 12 derniers mois" & Environment.NewLine &
                            "                                     moins de 20 % de stock restant" & Environment.NewLine &
                            "                                     pas de bon édité depuis au moins 6 mois */" & Environment.NewLine &
                            "                  (stats.V_ETAT_STOCK_N98.NbNaissances12mois>0)" & Environment.NewLine &
                            "              AND (stats.V_ETAT_STOCK_N98.NbFemellesPlus1an>0)" & Environment.NewLine &
                            "              AND (stats.V_ETAT_STOCK_N98.TauxStockRestant<=20)" & Environment.NewLine &
                            "              AND ((stats.V_ETAT_STOCK_N98.DtDernierEnvoiBonCommande<@DtLimiteDernierBonCommande) OR (stats.V_ETAT_STOCK_N98.DtDernierEnvoiBonCommande is null))" & Environment.NewLine &
                            "             )" & Environment.NewLine &
                            "           OR" & Environment.NewLine &
                            "             (/* Règle 2 : Cheptels avec femelles de plus de 1 an" & Environment.NewLine &
                            "                                         de 2 à 4 naissances les 12 derniers mois" & Environment.NewLine &
                            "                                         1 boucle dans le stock restant et un stock supérieur à 20 % des besoins" & Environment.NewLine &
                            "                                         pas de bon édité depuis au moins 6 mois */" & Environment.NewLine &
                            "                  (stats.V_ETAT_STOCK_N98.NbNaissances12mois>=2)" & Environment.NewLine &
                            "              AND (stats.V_ETAT_STOCK_N98.NbNaissances12mois<=4)" & Environment.NewLine &
                            "              AND (stats.V_ETAT_STOCK_N98.NbFemellesPlus1an>0)" & Environment.NewLine &
                            "              AND (stats.V_ETAT_STOCK_N98.StockTotal=1)" & Environment.NewLine &
                            "              AND (stats.V_ETAT_STOCK_N98.TauxStockRestant>20)" & Environment.NewLine &
                            "              AND ((stats.V_ETAT_STOCK_N98.DtDernierEnvoiBonCommande<@DtLimiteDernierBonCommande) OR (stats.V_ETAT_STOCK_N98.DtDernierEnvoiBonCommande is null))" & Environment.NewLine &
                            "             )" & Environment.NewLine &
                            "            )" & Environment.NewLine &
                            "     )" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine &
                            "  SELECT *" & Environment.NewLine &
                            "  FROM tmp_Selection" & Environment.NewLine &
                            "  WHERE (((CategorieCheptelBovin='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                            "         OR" & Environment.NewLine &
                            "         ((CategorieCheptelBovin='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                            "         OR" & Environment.NewLine &
                            "         ((CategorieCheptelBovin='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
                            "         OR" & Environment.NewLine &
                            "         ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
                            "  ORDER BY NumTiers;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' The recreated procedure drops any herd that has a matching EDI_HISTO row. A row
            ' matches on the selected types, on CdEdition between the two bounds inclusive, and on
            ' @CdAnnee. Only CHS herds with AdhFil 1 and a row in V_MVT_ELEVEUR_BOVIN_ACTIF are
            ' candidates. GROUP BY collapses repeated join rows to one per herd, and the category
            ' comes from CHS.Categorie, not from the tiers view. Example: with @SearchMasse 1,
            ' @SearchPonct 0 and a range of 5 to 8, a herd with a mass edition 6 for that year is
            ' excluded. A herd with only a one-off edition 6 is kept.
            EnqueueDropProcedure("ede.sp_cherche_edit_masse_AdherentCPB_actif", False)

            ' @AdhCL selects CPL, @AdhCCBV selects CPV and @AdhCLCCBV selects CPLV. Callers set
            ' them by these names, not by the category codes.
            EnqueueWithInfo("CREATE PROCEDURE ede.sp_cherche_edit_masse_AdherentCPB_actif" & Environment.NewLine &
                            "      @idEditDeb int," & Environment.NewLine &
                            "      @idEditFin int," & Environment.NewLine &
                            "      @SearchMasse bit," & Environment.NewLine &
                            "      @SearchPonct bit," & Environment.NewLine &
                            "      @CdAnnee Char(2)," & Environment.NewLine &
                            "      @AdhCL bit," & Environment.NewLine &
                            "      @AdhCCBV bit," & Environment.NewLine &
                            "      @AdhHCP bit," & Environment.NewLine &
                            "      @AdhCLCCBV bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Création des tables CTE pour sélectionner les éleveurs à faire" & Environment.NewLine &
                            "  WITH" & Environment.NewLine &
                            "  tmp_EditMasseECB /* Selection des éditions faites */" & Environment.NewLine &
                            "  AS (" & Environment.NewLine &
                            "      SELECT *" & Environment.NewLine &
                            "      FROM ede.EDI_HISTO" & Environment.NewLine &
                            "      WHERE ((((TypeEdition=1) AND (@SearchMasse=1)) OR ((TypeEdition=2) AND (@SearchPonct=1)))" & Environment.NewLine &
                            "           AND (CdEdition BETWEEN @idEditDeb AND @idEditFin)" & Environment.NewLine &
                            "           AND (CdAnnee=@CdAnnee))" & Environment.NewLine &
                            "     )," & Environment.NewLine &
                            "  tmp_EleveurEditMasseECB /* Mise en relation des éditions avec tous les éléveurs et choix de ceux qui n'ont pas d'édition */" & Environment.NewLine &
                            "  AS (" & Environment.NewLine &
                            "      SELECT belterex.CHS.CpCheptel," & Environment.NewLine &
                            "             belterex.CHS.Cheptel," & Environment.NewLine &
                            "             belterex.CHS.Categorie" & Environment.NewLine &
                            "      FROM (belterex.CHS" & Environment.NewLine &
                            "            INNER JOIN belterex.V_MVT_ELEVEUR_BOVIN_ACTIF" & Environment.NewLine &
                            "            ON belterex.CHS.Cheptel = belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel" & Environment.NewLine &
                            "           )" & Environment.NewLine &
                            "      LEFT JOIN tmp_EditMasseECB" & Environment.NewLine &
                            "      ON belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel = tmp_EditMasseECB.NumTiers" & Environment.NewLine &
                            "      WHERE ((tmp_EditMasseECB.IDEditHisto Is Null)" & Environment.NewLine &
                            "             AND" & Environment.NewLine &
                            "             (belterex.CHS.AdhFil=1))" & Environment.NewLine &
                            "      GROUP BY belterex.CHS.CpCheptel," & Environment.NewLine &
                            "               belterex.CHS.Cheptel," & Environment.NewLine &
                            "               belterex.CHS.Categorie" & Environment.NewLine &
                            "     )," & Environment.NewLine &
                            "  tmp_TiersECB /* Rajour des informations au format <tiers> */" & Environment.NewLine &
                            "  AS (" & Environment.NewLine &
                            "      SELECT tmp_EleveurEditMasseECB.Categorie," & Environment.NewLine &
                            "             belterex.V_CheptelAsTiers_DernierDet.*" & Environment.NewLine &
                            "      FROM tmp_EleveurEditMasseECB" & Environment.NewLine &
                            "      INNER JOIN belterex.V_CheptelAsTiers_DernierDet" & Environment.NewLine &
                            "      ON tmp_EleveurEditMasseECB.Cheptel = belterex.V_CheptelAsTiers_DernierDet.NumTiers" & Environment.NewLine &
                            "     )" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine &
                            "  SELECT *" & Environment.NewLine &
                            "  FROM tmp_TiersECB" & Environment.NewLine &
                            "  WHERE (((Categorie='CPL') AND (@AdhCL=1))" & Environment.NewLine &
                            "         OR" & Environment.NewLine &
                            "         ((Categorie='CPV') AND (@AdhCCBV=1))" & Environment.NewLine &
                            "         OR" & Environment.NewLine &
                            "         ((Categorie='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
                            "         OR" & Environment.NewLine &
                            "         ((Categorie='CPLV') AND (@AdhCLCCBV=1)))" & Environment.NewLine &
                            "  ORDER BY NumTiers;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' Unlike the AdherentCPB procedure, there is no CHS join and no AdhFil condition. Any
            ' herd in V_MVT_ELEVEUR_BOVIN_ACTIF without a matching edition is a candidate, and
            ' GROUP BY leaves one row per herd before the tiers join. Editions are matched on
            ' Cheptel against NumTiers alone. Results are ordered by PaysTiers and then NumTiers,
            ' not by NumTiers only.
            EnqueueDropProcedure("ede.sp_cherche_edit_masse_bovin_actif", False)

            ' Same edition exclusion and parameter mapping as the AdherentCPB procedure, but every
            ' active bovine herd is a candidate. The category comes from the tiers view's
            ' CategorieCheptelBovin.
            EnqueueWithInfo("CREATE PROCEDURE ede.sp_cherche_edit_masse_bovin_actif" & Environment.NewLine &
                            "      @idEditDeb int," & Environment.NewLine &
                            "      @idEditFin int," & Environment.NewLine &
                            "      @SearchMasse bit," & Environment.NewLine &
                            "      @SearchPonct bit," & Environment.NewLine &
                            "      @CdAnnee Char(2)," & Environment.NewLine &
                            "      @AdhCL bit," & Environment.NewLine &
                            "      @AdhCCBV bit," & Environment.NewLine &
                            "      @AdhHCP bit," & Environment.NewLine &
                            "      @AdhCLCCBV bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Création des tables CTE pour sélectionner les éleveurs à faire" & Environment.NewLine &
                            "  WITH" & Environment.NewLine &
                            "  tmp_EditMasseBovin /* Selection des éditions faites */" & Environment.NewLine &
                            "  AS (" & Environment.NewLine &
                            "      SELECT *" & Environment.NewLine &
                            "      FROM ede.EDI_HISTO" & Environment.NewLine &
                            "      WHERE ((((TypeEdition=1) AND (@SearchMasse=1)) OR ((TypeEdition=2) AND (@SearchPonct=1)))" & Environment.NewLine &
                            "           AND (CdEdition BETWEEN @idEditDeb AND @idEditFin)" & Environment.NewLine &
                            "           AND (CdAnnee=@CdAnnee))" & Environment.NewLine &
                            "     )," & Environment.NewLine &
                            "  tmp_EleveurEditMasseBovin /* Mise en relation des éditions avec tous les éléveurs et choix de ceux qui n'ont pas d'édition */" & Environment.NewLine &
                            "  AS (" & Environment.NewLine &
                            "      SELECT belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel" & Environment.NewLine &
                            "      FROM belterex.V_MVT_ELEVEUR_BOVIN_ACTIF" & Environment.NewLine &
                            "      LEFT JOIN tmp_EditMasseBovin" & Environment.NewLine &
                            "      ON belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel = tmp_EditMasseBovin.NumTiers" & Environment.NewLine &
                            "      WHERE tmp_EditMasseBovin.IdEditHisto Is Null" & Environment.NewLine &
                            "      GROUP BY belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel" & Environment.NewLine &
                            "     )," & Environment.NewLine &
                            "  tmp_TiersSelectionnes /* Récupération des tiers */" & Environment.NewLine &
                            "  AS (" & Environment.NewLine &
                            "      SELECT belterex.V_CheptelAsTiers_DernierDet.*" & Environment.NewLine &
                            "      FROM belterex.V_CheptelAsTiers_DernierDet" & Environment.NewLine &
                            "      INNER JOIN tmp_EleveurEditMasseBovin" & Environment.NewLine &
                            "      ON belterex.V_CheptelAsTiers_DernierDet.NumTiers = tmp_EleveurEditMasseBovin.Cheptel" & Environment.NewLine &
                            "     )" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine &
                            "  SELECT *" & Environment.NewLine &
                            "  FROM tmp_TiersSelectionnes" & Environment.NewLine &
                            "  WHERE (((CategorieCheptelBovin='CPL') AND (@AdhCL=1))" & Environment.NewLine &
                            "         OR" & Environment.NewLine &
                            "         ((CategorieCheptelBovin='CPV') AND (@AdhCCBV=1))" & Environment.NewLine &
                            "         OR" & Environment.NewLine &
                            "         ((CategorieCheptelBovin='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
                            "         OR" & Environment.NewLine &
                            "         ((CategorieCheptelBovin='CPLV') AND (@AdhCLCCBV=1)))" & Environment.NewLine &
                            "  ORDER BY PaysTiers, NumTiers;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' The recreated procedure counts, per herd, MVT rows for males (Sexe '1') that are
            ' still present and born before @DtLimiteNaissance. It only counts herds whose ECB row
            ' has no TDFinCon. Herds with no such male are absent, because that count is
            ' inner-joined. LastEditListe is the latest DtHeEdition for @CdEdit per tiers, and the
            ' LEFT JOIN leaves it NULL when the list was never produced. Example: a herd with one
            ' open ECB row, two qualifying males and a last list eight months ago is returned with
            ' NbMales 2. The same herd with a list three months ago is not.
            EnqueueDropProcedure("ede.sp_cherche_edit_masse_liste_taureaux_adn", False)

            ' @DtLimiteNaissance is @AgeMinimumMois months before now. For example, 18 keeps
            ' animals born more than 18 months ago. A NULL @AgeMinimumMois makes that date NULL,
            ' so no animal qualifies.
            EnqueueWithInfo("CREATE PROCEDURE ede.sp_cherche_edit_masse_liste_taureaux_adn" & Environment.NewLine &
                            "       @CdEdit int," & Environment.NewLine &
                            "       @AgeMinimumMois int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Initialisation de la date limite de la dernière liste envoyée (J - 6 mois)" & Environment.NewLine &
                            "  DECLARE @DtLimiteDerniereListe datetime;" & Environment.NewLine &
                            "  SELECT @DtLimiteDerniereListe = DATEADD(month,-6,GETDATE());" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Initialisation de la date limite de naissance des mâles (J - param)" & Environment.NewLine &
                            "  DECLARE @DtLimiteNaissance datetime;" & Environment.NewLine &
                            "  SELECT @DtLimiteNaissance = DATEADD(month,@AgeMinimumMois*-1,GETDATE());" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Requête d'extraction des cheptels au format <tiers>" & Environment.NewLine &
                            "  SELECT belterex.V_CheptelAsTiers_DernierDet.*," & Environment.NewLine &
                            "         CheptelsEcbAvecMale.NbMales," & Environment.NewLine &
                            "         Edition.LastEditListe" & Environment.NewLine &
                            "  FROM ((SELECT belterex.MVT.Cheptel," & Environment.NewLine &
                            "               Count(belterex.MVT.Bovin) AS NbMales" & Environment.NewLine &
                            "         FROM belterex.MVT" & Environment.NewLine &
                            "         INNER JOIN belterex.ECB ON belterex.MVT.Cheptel = belterex.ECB.Cheptel" & Environment.NewLine &
                            "         WHERE ((belterex.ECB.TDFinCon Is Null) AND" & Environment.NewLine &
                            "                (belterex.MVT.TDNais<@DtLimiteNaissance) AND" & Environment.NewLine &
                            "                (belterex.MVT.Sexe='1') AND" & Environment.NewLine &
                            "                (belterex.MVT.TDsortie Is Null)" & Environment.NewLine &
                            "               )" & Environment.NewLine &
                            "         GROUP BY belterex.MVT.Cheptel" & Environment.NewLine &
                            "        ) AS CheptelsEcbAvecMale" & Environment.NewLine &
                            "        INNER JOIN belterex.V_CheptelAsTiers_DernierDet ON CheptelsEcbAvecMale.Cheptel = belterex.V_CheptelAsTiers_DernierDet.NumTiers" & Environment.NewLine &
                            "       )" & Environment.NewLine &
                            "  LEFT JOIN (SELECT Max(ede.V_EDI_HISTO.DtHeEdition) AS LastEditListe," & Environment.NewLine &
                            "                    ede.V_EDI_HISTO.NumTiers" & Environment.NewLine &
                            "             FROM ede.V_EDI_HISTO" & Environment.NewLine &
                            "             WHERE (ede.V_EDI_HISTO.CdEdition=@CdEdit)" & Environment.NewLine &
                            "             GROUP BY ede.V_EDI_HISTO.NumTiers" & Environment.NewLine &
                            "            ) AS Edition" & Environment.NewLine &
                            "  ON CheptelsEcbAvecMale.Cheptel = Edition.NumTiers" & Environment.NewLine &
                            "  WHERE ((Edition.LastEditListe<@DtLimiteDerniereListe) OR (Edition.LastEditListe IS NULL))" & Environment.NewLine &
                            "  ORDER BY belterex.V_CheptelAsTiers_DernierDet.NumTiers;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' With @OnlyI1SansI2 set to 1, only herds with at least one V_REPOC_I1_SEUL row whose
            ' TDDateFic lies in the inclusive window are kept. With 0 or NULL, every candidate is
            ' kept, and Nb is NULL for herds without such rows. @BcDefType 'PT' keeps herds whose
            ' BcDefType is 'PT' or NULL. Any other non-NULL code needs an exact match, so herds
            ' with a NULL BcDefType drop out. A NULL @BcDefType keeps all herds. Only
            ' V_ELEVEURS_OC_ACTIFS rows with a non-NULL Indic are considered.
            EnqueueDropProcedure("ede.sp_cherche_edit_masse_OC_actifs", False)

            ' Editions are matched on type, an inclusive CdEdition range and year. With both
            ' search flags 0, or @idEditDeb above @idEditFin, no edition matches and every active
            ' OC herd with a non-NULL Indic is returned.
            EnqueueWithInfo("CREATE PROCEDURE ede.sp_cherche_edit_masse_OC_actifs" & Environment.NewLine &
                            "      @idEditDeb int," & Environment.NewLine &
                            "      @idEditFin int," & Environment.NewLine &
                            "      @SearchMasse bit," & Environment.NewLine &
                            "      @SearchPonct bit," & Environment.NewLine &
                            "      @CdAnnee Char(2)," & Environment.NewLine &
                            "      @BcDefType Char(2)," & Environment.NewLine &
                            "      @OnlyI1SansI2 bit," & Environment.NewLine &
                            "      @DtDebVerifI1SansI2 datetime," & Environment.NewLine &
                            "      @DtFinVerifI1SansI2 datetime" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Création des tables CTE pour sélectionner les éleveurs à faire" & Environment.NewLine &
                            "  WITH" & Environment.NewLine &
                            "  tmp_EditMasseOC /* Selection des éditions faites */" & Environment.NewLine &
                            "  AS (" & Environment.NewLine &
                            "      SELECT *" & Environment.NewLine &
                            "      FROM ede.EDI_HISTO" & Environment.NewLine &
                            "      WHERE (((@SearchMasse=1 and ede.EDI_HISTO.TypeEdition=1)" & Environment.NewLine &
                            "          OR (@SearchPonct=1 and ede.EDI_HISTO.TypeEdition=2))" & Environment.NewLine &
                            "         AND (ede.EDI_HISTO.CdEdition BETWEEN @idEditDeb AND @idEDitFin)" & Environment.NewLine &
                            "         AND (ede.EDI_HISTO.CdAnnee=@CdAnnee))" & Environment.NewLine &
                            "     )," & Environment.NewLine &
                            "  tmp_EleveurEditMasseOC /* Mise en relation des éditions avec tous les éléveurs et choix de ceux qui n'ont pas d'édition */" & Environment.NewLine &
                            "  AS (" & Environment.NewLine &
                            "      SELECT ElevOC.*" & Environment.NewLine &
                            "      FROM (SELECT *" & Environment.NewLine &
                            "            FROM belterex.V_ELEVEURS_OC_ACTIFS" & Environment.NewLine &
                            "            WHERE belterex.V_ELEVEURS_OC_ACTIFS.Indic IS NOT NULL" & Environment.NewLine &
                            "           ) AS ElevOC" & Environment.NewLine &
                            "      LEFT JOIN tmp_EditMasseOC" & Environment.NewLine &
                            "      ON ElevOC.Cheptel = tmp_EditMasseOC.NumTiers" & Environment.NewLine &
                            "      WHERE (tmp_EditMasseOC.IdEditHisto IS NULL)" & Environment.NewLine &
                            "     )," & Environment.NewLine &
                            "  tmp_EleveurAvecI1SansI2  /*Recherche les éleveurs qui ont des commandes I1 sans I2 sur la période */" & Environment.NewLine &
                            "  AS (" & Environment.NewLine &
                            "      SELECT tmp_EleveurEditMasseOC.*," & Environment.NewLine &
                            "             ElevAvecI2.Nb" & Environment.NewLine &
                            "      FROM (SELECT Count(*) as Nb," & Environment.NewLine &
                            "                   Cheptel" & Environment.NewLine &
                            "            FROM belterex.V_REPOC_I1_SEUL" & Environment.NewLine &
                            "            WHERE (TDDateFic BETWEEN @DtDebVerifI1SansI2 AND @DtFinVerifI1SansI2)" & Environment.NewLine &
                            "            GROUP BY Cheptel" & Environment.NewLine &
                            "           ) AS ElevAvecI2" & Environment.NewLine &
                            "      RIGHT JOIN tmp_EleveurEditMasseOC" & Environment.NewLine &
                            "      ON ElevAvecI2.Cheptel = tmp_EleveurEditMasseOC.Cheptel" & Environment.NewLine &
                            "      WHERE ((ElevAvecI2.Nb IS NOT NULL) AND (@OnlyI1SansI2 = 1))" & Environment.NewLine &
                            "            OR" & Environment.NewLine &
                            "            (@OnlyI1SansI2 = 0) OR (@OnlyI1SansI2 IS NULL)" & Environment.NewLine &
                            Environment.NewLine &
                            "     )" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Lancement de la sélection de la catégorie d'éleveur restant à selectionner" & Environment.NewLine &
                            "  SELECT Det.*" & Environment.NewLine &
                            "  FROM belterex.V_CheptelAsTiers_DernierDet Det" & Environment.NewLine &
                            "  INNER JOIN tmp_EleveurAvecI1SansI2" & Environment.NewLine &
                            "  ON Det.NumTiers = tmp_EleveurAvecI1SansI2.Cheptel" & Environment.NewLine &
                            "  WHERE (((@BcDefType='PT') AND ((tmp_EleveurAvecI1SansI2.BcDefType='PT') OR (tmp_EleveurAvecI1SansI2.BcDefType is Null)))" & Environment.NewLine &
                            "      OR (((@BcDefType<>'PT') AND (@BcDefType is not Null)) AND (tmp_EleveurAvecI1SansI2.BcDefType=@BcDefType))" & Environment.NewLine &
                            "      OR (@BcDefType IS NULL))" & Environment.NewLine &
                            "  ORDER BY Det.PaysTiers, Det.NumTiers;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' Pig herds are joined to CHS on both CpCheptel and Cheptel, but editions are excluded
            ' by matching Cheptel alone against NumTiers. The CTE carries PorcEngr, PorcNais and
            ' PorcNaisEng. The final SELECT returns only Chep.*, the tiers columns, so those pig
            ' columns and AdhCOPVIAL do not reach the caller. Results are ordered by PaysTiers and
            ' then NumTiers.
            EnqueueDropProcedure("ede.sp_cherche_edit_masse_porcin_actif", False)

            ' A @AdhCOPVIAL of 1 keeps herds with AdhCOPVIAL 1. A value of 0 keeps herds with 0 or
            ' NULL, and NULL ignores the criterion.
            EnqueueWithInfo("CREATE PROCEDURE ede.sp_cherche_edit_masse_porcin_actif" & Environment.NewLine &
                            "      @idEditDeb int," & Environment.NewLine &
                            "      @idEditFin int," & Environment.NewLine &
                            "      @SearchMasse bit," & Environment.NewLine &
                            "      @SearchPonct bit," & Environment.NewLine &
                            "      @CdAnnee Char(2)," & Environment.NewLine &
                            "      @AdhCOPVIAL bit -- Valeur NULL si on veut ignorer ce critère" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Création des tables CTE pour sélectionner les éleveurs à faire" & Environment.NewLine &
                            "  WITH" & Environment.NewLine &
                            "  tmp_EditPorcin /* Sélection des éditions faites */" & Environment.NewLine &
                            "  AS (" & Environment.NewLine &
                            "      SELECT *" & Environment.NewLine &
                            "      FROM ede.EDI_HISTO" & Environment.NewLine &
                            "      WHERE ((((TypeEdition=1) AND (@SearchMasse=1)) OR ((TypeEdition=2) AND (@SearchPonct=1)))" & Environment.NewLine &
                            "           AND (CdEdition BETWEEN @idEditDeb AND @idEditFin)" & Environment.NewLine &
                            "           AND (CdAnnee=@CdAnnee))" & Environment.NewLine &
                            "     )," & Environment.NewLine &
                            "  tmp_EleveurEditMassePorcin /* Fusion des infos porcines actives et filtre des non édités */" & Environment.NewLine &
                            "  AS (" & Environment.NewLine &
                            "      SELECT belterex.V_ELEVEURS_PORCINS_ACTIFS.*," & Environment.NewLine &
                            "             belterex.CHS.PorcEngr," & Environment.NewLine &
                            "             belterex.CHS.PorcNais," & Environment.NewLine &
                            "             belterex.CHS.PorcNaisEng," & Environment.NewLine &
                            "             tmp_EditPorcin.IDEditHisto" & Environment.NewLine &
                            "      FROM (belterex.V_ELEVEURS_PORCINS_ACTIFS" & Environment.NewLine &
                            "            INNER JOIN belterex.CHS" & Environment.NewLine &
                            "            ON ((belterex.V_ELEVEURS_PORCINS_ACTIFS.CpCheptel=belterex.CHS.CpCheptel) AND (belterex.V_ELEVEURS_PORCINS_ACTIFS.Cheptel=belterex.CHS.Cheptel))" & Environment.NewLine &
                            "           )" & Environment.NewLine &
                            "      LEFT JOIN tmp_EditPorcin" & Environment.NewLine &
                            "      ON belterex.CHS.Cheptel=tmp_EditPorcin.NumTiers" & Environment.NewLine &
                            "      WHERE (IdEditHisto IS NULL)" & Environment.NewLine &
                            "     )" & Environment.NewLine &
                            Environment.NewLine &
                            "  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine &
                            "  SELECT Chep.*" & Environment.NewLine &
                            "  FROM tmp_EleveurEditMassePorcin ChPorc" & Environment.NewLine &
                            "  INNER JOIN belterex.V_CheptelAsTiers_DernierDet Chep" & Environment.NewLine &
                            "  ON Chep.NumTiers = ChPorc.Cheptel" & Environment.NewLine &
                            "  WHERE (((ChPorc.AdhCOPVIAL=1) AND (@AdhCOPVIAL=1))" & Environment.NewLine &
                            "         OR" & Environment.NewLine &
                            "         (((ChPorc.AdhCOPVIAL=0) OR (ChPorc.AdhCOPVIAL IS NULL)) AND (@AdhCOPVIAL=0))" & Environment.NewLine &
                            "         OR" & Environment.NewLine &
                            "         (@AdhCOPVIAL IS NULL))" & Environment.NewLine &
                            "  ORDER BY Chep.PaysTiers, Chep.NumTiers;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub

        Private Sub MajProcessElements()
            ' Each extraction procedure is dropped and then created, so this step can run whether
            ' or not the old definition exists.
            EnqueueDropProcedure("ede.sp_extract_cheptel_for_abonnement_EstElevage", False)

            ' @MaxElev of 0 or NULL becomes 100000. A negative value makes TOP raise an error.
            EnqueueWithInfo("CREATE PROCEDURE ede.sp_extract_cheptel_for_abonnement_EstElevage" & Environment.NewLine &
                            "       @CdAnnee Char(2)," & Environment.NewLine &
                            "       @CdPrestation int," & Environment.NewLine &
                            "       @MaxElev int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine &
                            Environment.NewLine &
                            "     WITH" & Environment.NewLine &
                            "     tmp_Eleveurs /* Table temporaire des éleveurs à facturer */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT belterex.V_ABO.*," & Environment.NewLine &
                            "                belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.NbBovin" & Environment.NewLine &
                            "         FROM belterex.V_ABO LEFT JOIN belterex.V_MVT_ELEVEUR_BOVIN_ACTIF" & Environment.NewLine &
                            "         ON belterex.V_ABO.Cheptel = belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel" & Environment.NewLine &
                            "         WHERE belterex.V_ABO.CodActif=1" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT tmp_Eleveurs.*," & Environment.NewLine &
                            "                Commandes.IDCommande" & Environment.NewLine &
                            "         FROM (SELECT c.IDCommande," & Environment.NewLine &
                            "                      c.NumTiers" & Environment.NewLine &
                            "               FROM INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
                            "               WHERE ((c.CdAnnee=@CdAnnee)" & Environment.NewLine &
                            "                  AND (c.CdPrestation=@CdPrestation))" & Environment.NewLine &
                            "              ) AS Commandes" & Environment.NewLine &
                            "         RIGHT JOIN tmp_Eleveurs ON Commandes.NumTiers = tmp_Eleveurs.Cheptel" & Environment.NewLine &
                            "         WHERE Commandes.IDCommande Is Null" & Environment.NewLine &
                            "        )" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Renvoi des données */" & Environment.NewLine &
                            "     SELECT TOP (@MaxElev)" & Environment.NewLine &
                            "            tmp_Restant.*" & Environment.NewLine &
                            "     FROM tmp_Restant" & Environment.NewLine &
                            "     ORDER BY Cheptel;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' The last control per herd is the V_REFLETS row with the greatest DatCtle on or
            ' before @DtFinMois. The LEFT JOIN keeps herds that have no control, with DatCtle and
            ' TroupNbVP set to NULL. Two V_REFLETS rows sharing that latest date give the herd two
            ' rows. Orders are matched on MoisCL as well as year and prestation, so a herd already
            ' ordered for another month is still returned for @MoisCl. Both @MoisCl and @DtFinMois
            ' are echoed as columns in every row.
            EnqueueDropProcedure("ede.sp_extract_cheptel_for_Controle_Laitier", False)

            ' A herd counts as active at month end when DACOCL is on or before @DtFinMois and
            ' DAFICL is either NULL or on or after it. A control ending exactly on @DtFinMois is
            ' still included.
            EnqueueWithInfo("CREATE PROCEDURE ede.sp_extract_cheptel_for_Controle_Laitier" & Environment.NewLine &
                            "       @CdAnnee Char(2)," & Environment.NewLine &
                            "       @CdPrestation int," & Environment.NewLine &
                            "       @MaxElev int," & Environment.NewLine &
                            "       @MoisCl char(6)," & Environment.NewLine &
                            "       @DtFinMois datetime" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine &
                            Environment.NewLine &
                            "     WITH" & Environment.NewLine &
                            "     tmp_Eleveurs /* Table temporaire des éleveurs actif en fin de mois à facturer */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT belterex.TMP_ULTYCO.Cheptel," & Environment.NewLine &
                            "                belterex.TMP_ULTYCO.NACOCL AS NatureControle," & Environment.NewLine &
                            "                belterex.TMP_ULTYCO.REMESU AS ResponsableMesure," & Environment.NewLine &
                            "                belterex.TMP_ULTYCO.TROBCL AS NbTraiteObserve," & Environment.NewLine &
                            "                belterex.TMP_ULTYCO.FRPACL AS FrequencePassage," & Environment.NewLine &
                            "                belterex.TMP_ULTYCO.SECHCL AS SecteurCl," & Environment.NewLine &
                            "                belterex.TMP_ULTYCO.PRROTR AS PresenceRobot" & Environment.NewLine &
                            "         FROM belterex.TMP_ULTYCO" & Environment.NewLine &
                            "         WHERE ((belterex.TMP_ULTYCO.DACOCL<=@DtFinMois)" & Environment.NewLine &
                            "            AND (belterex.TMP_ULTYCO.DAFICL Is Null))" & Environment.NewLine &
                            "            OR ((belterex.TMP_ULTYCO.DACOCL<=@DtFinMois)" & Environment.NewLine &
                            "            AND (belterex.TMP_ULTYCO.DAFICL>=@DtFinMois))" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmp_Controle /* Création de la table temporaire complétée du dernier contrôle */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT tmp_Eleveurs.*," & Environment.NewLine &
                            "                DernierControle.DatCtle," & Environment.NewLine &
                            "                DernierControle.TroupNbVP" & Environment.NewLine &
                            "         FROM tmp_Eleveurs" & Environment.NewLine &
                            "              LEFT JOIN (SELECT belterex.V_REFLETS.NumCheptel," & Environment.NewLine &
                            "                                belterex.V_REFLETS.DatCtle," & Environment.NewLine &
                            "                                belterex.V_REFLETS.TroupNbVP" & Environment.NewLine &
                            "                         FROM (SELECT belterex.V_REFLETS.NumCheptel," & Environment.NewLine &
                            "                                      Max(belterex.V_REFLETS.DatCtle) AS MaxDeDatCtle" & Environment.NewLine &
                            "                               FROM belterex.V_REFLETS" & Environment.NewLine &
                            "                               WHERE belterex.V_REFLETS.DatCtle<=@DtFinMois" & Environment.NewLine &
                            "                               GROUP BY belterex.V_REFLETS.NumCheptel) AS MaxControle" & Environment.NewLine &
                            "                         INNER JOIN belterex.V_REFLETS" & Environment.NewLine &
                            "                         ON (MaxControle.MaxDeDatCtle = belterex.V_REFLETS.DatCtle) AND (MaxControle.NumCheptel = belterex.V_REFLETS.NumCheptel)) AS DernierControle" & Environment.NewLine &
                            "              ON tmp_Eleveurs.Cheptel = DernierControle.NumCheptel" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT tmp_Controle.*," & Environment.NewLine &
                            "                @MoisCl AS MoisCl," & Environment.NewLine &
                            "                @DtFinMois AS DtFinMois," & Environment.NewLine &
                            "                Commandes.IDCommande" & Environment.NewLine &
                            "         FROM (SELECT c.IDCommande," & Environment.NewLine &
                            "                      c.NumTiers" & Environment.NewLine &
                            "               FROM INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
                            "               WHERE ((c.CdAnnee=@CdAnnee)" & Environment.NewLine &
                            "                  AND (c.CdPrestation=@CdPrestation)" & Environment.NewLine &
                            "                  AND (c.MoisCL=@MoisCl))" & Environment.NewLine &
                            "              ) AS Commandes" & Environment.NewLine &
                            "         RIGHT JOIN tmp_Controle ON Commandes.NumTiers = tmp_Controle.Cheptel" & Environment.NewLine &
                            "         WHERE Commandes.IDCommande Is Null" & Environment.NewLine &
                            "        )" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Renvoi des données */" & Environment.NewLine &
                            "     SELECT TOP (@MaxElev)" & Environment.NewLine &
                            "            tmp_Restant.*" & Environment.NewLine &
                            "     FROM tmp_Restant" & Environment.NewLine &
                            "     ORDER BY Cheptel;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' ECB is left-joined to UL through CheptelIPG and inner-joined to CHS, and the herd
            ' must also appear in V_MVT_ELEVEUR_BOVIN_ACTIF. The category filter runs after the
            ' order exclusion but before TOP, so @MaxElev counts only herds in the selected
            ' categories. For example, @MaxElev 10 with only @AdhCPL set returns up to ten CPL
            ' herds. Because Cheptel is renamed NumCheptel, the order join and the final ORDER BY
            ' use NumCheptel.
            EnqueueDropProcedure("ede.sp_extract_cheptel_for_cotisation_ECB", False)

            ' A herd is kept when its ECB row has no TDFinCon and either no UL row joins or the UL
            ' row's DatCes is set. A UL row with DatCrea set and no DatCes excludes it.
            EnqueueWithInfo("CREATE PROCEDURE ede.sp_extract_cheptel_for_cotisation_ECB" & Environment.NewLine &
                            "       @CdAnnee Char(2)," & Environment.NewLine &
                            "       @AdhCPL bit," & Environment.NewLine &
                            "       @AdhCPV bit," & Environment.NewLine &
                            "       @AdhHCP bit," & Environment.NewLine &
                            "       @AdhCPLV bit," & Environment.NewLine &
                            "       @CdPrestation int," & Environment.NewLine &
                            "       @MaxElev int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine &
                            Environment.NewLine &
                            "     WITH" & Environment.NewLine &
                            "     tmp_Eleveurs /* Table temporaire des éleveurs à facturer */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel AS NumCheptel," & Environment.NewLine &
                            "                belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.NbBovin," & Environment.NewLine &
                            "                belterex.ECB.TDDebCon AS DtDebECB," & Environment.NewLine &
                            "                belterex.ECB.TDFinCon AS DtFinECB," & Environment.NewLine &
                            "                belterex.UL.DatCrea AS DtDebCL," & Environment.NewLine &
                            "                belterex.UL.DatCes AS DtFinCL," & Environment.NewLine &
                            "                belterex.CHS.AdhFil," & Environment.NewLine &
                            "                belterex.CHS.AdhCCBV," & Environment.NewLine &
                            "                belterex.CHS.AdhCL," & Environment.NewLine &
                            "                belterex.CHS.Categorie" & Environment.NewLine &
                            "        FROM belterex.V_MVT_ELEVEUR_BOVIN_ACTIF" & Environment.NewLine &
                            "        INNER JOIN ((belterex.ECB LEFT JOIN belterex.UL ON belterex.ECB.Cheptel = belterex.UL.CheptelIPG)" & Environment.NewLine &
                            "        INNER JOIN belterex.CHS ON belterex.ECB.Cheptel = belterex.CHS.Cheptel) ON belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel = belterex.CHS.Cheptel" & Environment.NewLine &
                            "        WHERE ((belterex.ECB.TDFinCon Is Null)" & Environment.NewLine &
                            "           AND (belterex.UL.DatCrea Is Null))" & Environment.NewLine &
                            "           OR ((belterex.ECB.TDFinCon Is Null)" & Environment.NewLine &
                            "           AND (belterex.UL.DatCes Is Not Null))" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT tmp_Eleveurs.*," & Environment.NewLine &
                            "                Commandes.IDCommande" & Environment.NewLine &
                            "         FROM (SELECT c.IDCommande," & Environment.NewLine &
                            "                      c.NumTiers" & Environment.NewLine &
                            "               FROM INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
                            "               WHERE ((c.CdAnnee=@CdAnnee)" & Environment.NewLine &
                            "                  AND (c.CdPrestation=@CdPrestation))" & Environment.NewLine &
                            "              ) AS Commandes" & Environment.NewLine &
                            "         RIGHT JOIN tmp_Eleveurs ON Commandes.NumTiers = tmp_Eleveurs.NumCheptel" & Environment.NewLine &
                            "         WHERE Commandes.IDCommande Is Null" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmp_Restant" & Environment.NewLine &
                            "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               ((Categorie='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
                            "        )" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Renvoi des données */" & Environment.NewLine &
                            "     SELECT TOP (@MaxElev)" & Environment.NewLine &
                            "            tmp_FiltreCategorie.*" & Environment.NewLine &
                            "     FROM tmp_FiltreCategorie" & Environment.NewLine &
                            "     ORDER BY NumCheptel;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' Unlike the other extraction procedures, this one has no @MaxElev cap and no
            ' exclusion of herds that already have orders. GROUP BY on NUCHEP and Categorie
            ' collapses several qualifying EDI rows into one row per herd before the tiers join. A
            ' herd without a TypeTiers '1' row in V_CheptelAsTiers_DernierDet drops out. The
            ' category flags are declared with @AdhHCP first, an order that differs from the ECB
            ' procedure, so callers passing parameters by position must follow this list.
            EnqueueDropProcedure("ede.sp_extract_cheptel_for_cotisation", False)

            ' A herd is kept when at least one EDI row has NbBovValid above 0, TypDoc 'B' or 'O',
            ' and TDaFinPer exactly equal to @DtFinLivre. The equality includes the time part, so
            ' a value with a different time of day matches nothing.
            EnqueueWithInfo("CREATE PROCEDURE ede.sp_extract_cheptel_for_cotisation" & Environment.NewLine &
                            "       @AnneeCotisation char(2)," & Environment.NewLine &
                            "       @DtFinLivre datetime," & Environment.NewLine &
                            "       @AdhHCP bit," & Environment.NewLine &
                            "       @AdhCPL bit," & Environment.NewLine &
                            "       @AdhCPV bit," & Environment.NewLine &
                            "       @AdhCPLV bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     WITH" & Environment.NewLine &
                            "     tmp_LivreAnnee /* Recherche des livres réalisés */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT belterex.CHEPID.NUCHEP," & Environment.NewLine &
                            "                belterex.CHS.Categorie" & Environment.NewLine &
                            "         FROM (belterex.EDI" & Environment.NewLine &
                            "               INNER JOIN belterex.CHEPID" & Environment.NewLine &
                            "               ON belterex.EDI.Cheptel = belterex.CHEPID.NUCHEP)" & Environment.NewLine &
                            "         INNER JOIN belterex.CHS" & Environment.NewLine &
                            "         ON belterex.CHEPID.NUCHEP = belterex.CHS.Cheptel" & Environment.NewLine &
                            "         WHERE ((belterex.EDI.NbBovValid > 0)" & Environment.NewLine &
                            "            And ((belterex.EDI.TypDoc='B') or (belterex.EDI.TypDoc='O'))" & Environment.NewLine &
                            "            And (belterex.EDI.TDaFinPer = @DtFinLivre))" & Environment.NewLine &
                            "         GROUP BY belterex.CHEPID.NUCHEP, belterex.CHS.Categorie" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT tmp_LivreAnnee.*" & Environment.NewLine &
                            "         FROM tmp_LivreAnnee" & Environment.NewLine &
                            "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               ((Categorie='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
                            "        )" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine &
                            "     SELECT Chept.*" & Environment.NewLine &
                            "     FROM tmp_FiltreCategorie" & Environment.NewLine &
                            "     INNER JOIN belterex.V_CheptelAsTiers_DernierDet Chept" & Environment.NewLine &
                            "     ON tmp_FiltreCategorie.NUCHEP=Chept.NumTiers" & Environment.NewLine &
                            "     ORDER BY Chept.NumTiers;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub
    End Class
End Namespace
