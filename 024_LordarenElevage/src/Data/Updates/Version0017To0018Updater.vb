' Rebuilds the GDS67 billing views in the gds schema as the step that takes the database from
' version 17 to version 18. The constructor hands the base updater a data worker, a checker and
' the two version numbers. FillSqlCommands then enqueues SQL: first it drops the four views, then
' it recreates them. The three views built after the article breakdown view all select from it, so
' it must be created first. Each view reads from the INTER_SERVICES database and keeps only rows
' whose CdOrganisme is 'GDS67'.
Namespace Lordaren.Elevage.Data.Updates
  ''' <summary>
  ''' Inherits the queueing helpers used below (EnqueueDropView, EnqueueWithInfo) from the SQL
  ''' Server base updater. It is Friend and NotInheritable, so only this assembly can create it, and
  ''' the version step cannot be changed by subclassing.
  ''' </summary>
  Friend NotInheritable Class Version0017To0018Updater
    Inherits Global.GallaTor.Data.SqlServer.BaseSqlServerUpdater

#Region " Constructors "

    ''' <summary>
    ''' Takes no arguments, so the caller does not need to know the data worker, the checker or the
    ''' version numbers.
    ''' </summary>
    Public Sub New()
      ' Passes 17 and 18 as the source and target schema versions. A fresh EdeDataWorker and a new
      ' EdeDataChecker are created for each updater instance.
      MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 17, 18)
    End Sub

#End Region

#Region " Overrides "

    ''' <summary>
    ''' Override that fills the base class's command queue. The commands are enqueued in the order
    ''' they must run: every drop comes before any create, and the article breakdown view comes
    ''' before the views that read it.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' The drops come first because CREATE VIEW fails when a view with that name already exists.
      ' Dropping all four views up front lets the step recreate them whatever definition version
      ' 17 left behind.
      MyBase.EnqueueDropView("gds.V_FAC_FACTURE", True)
      MyBase.EnqueueDropView("gds.V_FAC_FACTURE_ACTIVES", True)
      MyBase.EnqueueDropView("gds.V_FAC_REPARTITION_ARTICLES", True)
      MyBase.EnqueueDropView("gds.V_FAC_BORDEREAU", True)

      ' Builds one row per invoice (CdFacture) with the TTC amount of its GDS67 articles split by
      ' tariff reference. The inner select computes each article's totals. For example, NbElement
      ' 3, MontantUnitHT 10 and TauxTVA 0.2 give TotalHT 30, TotalTVA 6 and TotalTTC 36, each
      ' converted to money. PIVOT moves TotalTTC into the column named by CdReference, so an
      ' article with reference GDS puts 36 under [GDS] and NULL under the other six columns. The
      ' other selected columns stay in the pivot's implicit grouping, so the pivot gives one row
      ' per article. The outer GROUP BY CdFacture then sums those rows into one row per invoice.
      MyBase.EnqueueWithInfo("CREATE VIEW gds.V_FAC_REPARTITION_ARTICLES" & Global.System.Environment.NewLine &
        "AS" & Global.System.Environment.NewLine &
        "  SELECT CdFacture," & Global.System.Environment.NewLine &
        "       SUM([GLOBAL]) AS TarifGlobal," & Global.System.Environment.NewLine &
        "       SUM([GDS]) AS PartGDS," & Global.System.Environment.NewLine &
        "       SUM([ASDA]) AS PartASDA," & Global.System.Environment.NewLine &
        "       SUM([FDSEA]) AS PartFDSEA," & Global.System.Environment.NewLine &
        "       SUM([EDE]) AS PartEDE," & Global.System.Environment.NewLine &
        "       SUM([CASOL]) AS PartCaisseSolidarite," & Global.System.Environment.NewLine &
        "       SUM([REMCOTFORF]) AS RemiseCotForfaitaire" & Global.System.Environment.NewLine &
        "  FROM" & Global.System.Environment.NewLine &
        "  (SELECT art.CdFacture," & Global.System.Environment.NewLine &
        "       art.IDArticle," & Global.System.Environment.NewLine &
        "       art.NbElement," & Global.System.Environment.NewLine &
        "       tarif.Libelle," & Global.System.Environment.NewLine &
        "       tarif.MontantUnitHT," & Global.System.Environment.NewLine &
        "       tarif.TauxTVA," & Global.System.Environment.NewLine &
        "       CONVERT(money,(art.NbElement*tarif.MontantUnitHT)) AS TotalHT," & Global.System.Environment.NewLine &
        "       CONVERT(money,((art.NbElement*tarif.MontantUnitHT)*tarif.TauxTVA)) AS TotalTVA," & Global.System.Environment.NewLine &
        "       CONVERT(money,((art.NbElement*tarif.MontantUnitHT)+((art.NbElement*tarif.MontantUnitHT)*tarif.TauxTVA))) AS TotalTTC," & Global.System.Environment.NewLine &
        "       art.Observations," & Global.System.Environment.NewLine &
        "       tarif.CdOrganisme," & Global.System.Environment.NewLine &
        "       tarif.CdCategorie," & Global.System.Environment.NewLine &
        "       tarif.CdReference" & Global.System.Environment.NewLine &
        "  FROM INTER_SERVICES.dbo.FAC_ARTICLE art INNER JOIN INTER_SERVICES.dbo.FAC_TARIF_ARTICLE tarif ON art.CdTarifArticle = tarif.IDTarifArticle" & Global.System.Environment.NewLine &
        "  WHERE tarif.CdOrganisme='GDS67'" & Global.System.Environment.NewLine &
        "  ) AS Articles" & Global.System.Environment.NewLine &
        "  PIVOT (SUM([TotalTTC]) FOR CdReference IN ([GLOBAL], [GDS], [ASDA], [FDSEA], [EDE], [CASOL], [REMCOTFORF])) AS ArticleRefs" & Global.System.Environment.NewLine &
        "  GROUP BY CdFacture;")

      ' Adds the breakdown columns from gds.V_FAC_REPARTITION_ARTICLES to every column of the
      ' INTER_SERVICES invoice view. Because the join is INNER, an invoice appears here only if
      ' the breakdown view has a row for it, which means it has at least one article priced with a
      ' GDS67 tariff. A Part column is NULL when none of the invoice's articles carries that
      ' reference, since SUM over only NULLs gives NULL. Callers that add the parts together need
      ' to allow for this.
      MyBase.EnqueueWithInfo("CREATE VIEW gds.V_FAC_FACTURE" & Global.System.Environment.NewLine &
        "AS" & Global.System.Environment.NewLine &
        "  SELECT f.IdFacture," & Global.System.Environment.NewLine &
        "         f.TypeTiers," & Global.System.Environment.NewLine &
        "         f.CpTiers," & Global.System.Environment.NewLine &
        "         f.NumTiers," & Global.System.Environment.NewLine &
        "         f.TypeFacture," & Global.System.Environment.NewLine &
        "         f.Annee," & Global.System.Environment.NewLine &
        "         f.NumOrdre," & Global.System.Environment.NewLine &
        "         f.Civilite," & Global.System.Environment.NewLine &
        "         f.Nom," & Global.System.Environment.NewLine &
        "         f.Adresse," & Global.System.Environment.NewLine &
        "         f.Adresse2," & Global.System.Environment.NewLine &
        "         f.CodePostal," & Global.System.Environment.NewLine &
        "         f.Ville," & Global.System.Environment.NewLine &
        "         f.CdOrganisme," & Global.System.Environment.NewLine &
        "         f.DtCreation," & Global.System.Environment.NewLine &
        "         f.UserCreation," & Global.System.Environment.NewLine &
        "         f.OrigineCreation," & Global.System.Environment.NewLine &
        "         f.DtMiseEnFact," & Global.System.Environment.NewLine &
        "         f.CdDemandeFact," & Global.System.Environment.NewLine &
        "         f.DtLimitePaiement," & Global.System.Environment.NewLine &
        "         f.DtTitre," & Global.System.Environment.NewLine &
        "         f.NumTitre," & Global.System.Environment.NewLine &
        "         f.AnneeTitre," & Global.System.Environment.NewLine &
        "         f.Annule," & Global.System.Environment.NewLine &
        "         f.Statut," & Global.System.Environment.NewLine &
        "         f.DtAnnulation," & Global.System.Environment.NewLine &
        "         f.MotifAnnulation," & Global.System.Environment.NewLine &
        "         f.UserAnnulation," & Global.System.Environment.NewLine &
        "         f.Observations," & Global.System.Environment.NewLine &
        "         f.SectCL," & Global.System.Environment.NewLine &
        "         f.MoisCL," & Global.System.Environment.NewLine &
        "         f.CdCommande," & Global.System.Environment.NewLine &
        "         f.CdComplCotisation," & Global.System.Environment.NewLine &
        "         f.CdPrestation," & Global.System.Environment.NewLine &
        "         f.CdLotPaiements," & Global.System.Environment.NewLine &
        "         f.OrdreLotPaiements," & Global.System.Environment.NewLine &
        "         f.CodePrestation," & Global.System.Environment.NewLine &
        "         f.CategoriePrestation," & Global.System.Environment.NewLine &
        "         f.LibPrestation," & Global.System.Environment.NewLine &
        "         f.LibTypeFacture," & Global.System.Environment.NewLine &
        "         f.LibOrigineCreation," & Global.System.Environment.NewLine &
        "         f.LibStatutLong," & Global.System.Environment.NewLine &
        "         f.LibStatutCourt," & Global.System.Environment.NewLine &
        "         f.LibOrganismeNomCourt," & Global.System.Environment.NewLine &
        "         f.LibOrganismeNomLong," & Global.System.Environment.NewLine &
        "         f.NbArticles," & Global.System.Environment.NewLine &
        "         f.FactureBrutHT," & Global.System.Environment.NewLine &
        "         f.FactureBrutTVA," & Global.System.Environment.NewLine &
        "         f.FactureBrutTTC," & Global.System.Environment.NewLine &
        "         f.FactureRemiseHT," & Global.System.Environment.NewLine &
        "         f.FactureRemiseTVA," & Global.System.Environment.NewLine &
        "         f.FactureRemiseTTC," & Global.System.Environment.NewLine &
        "         f.FactureTotalHT," & Global.System.Environment.NewLine &
        "         f.FactureTotalTVA," & Global.System.Environment.NewLine &
        "         f.FactureTotalTTC," & Global.System.Environment.NewLine &
        "         f.NbPaiements," & Global.System.Environment.NewLine &
        "         f.DerniereDatePaiement," & Global.System.Environment.NewLine &
        "         f.TotalPaye," & Global.System.Environment.NewLine &
        "         f.ResteAPayer," & Global.System.Environment.NewLine &
        "         r.TarifGlobal," & Global.System.Environment.NewLine &
        "         r.PartASDA," & Global.System.Environment.NewLine &
        "         r.PartGDS," & Global.System.Environment.NewLine &
        "         r.PartFDSEA," & Global.System.Environment.NewLine &
        "         r.PartCaisseSolidarite," & Global.System.Environment.NewLine &
        "         r.PartEDE," & Global.System.Environment.NewLine &
        "         r.RemiseCotForfaitaire" & Global.System.Environment.NewLine &
        "FROM INTER_SERVICES.dbo.V_FAC_FACTURE f" & Global.System.Environment.NewLine &
        "INNER JOIN gds.V_FAC_REPARTITION_ARTICLES r" & Global.System.Environment.NewLine &
        "ON f.IdFacture = r.CdFacture" & Global.System.Environment.NewLine &
        "WHERE f.CdOrganisme='GDS67';")

      ' Has the same columns, join and organisme filter as gds.V_FAC_FACTURE. It keeps only
      ' invoices whose Annule is 0 and whose DtMiseEnFact is set, so invoices that are flagged as
      ' cancelled or have no billing date are left out. When a column is added to or removed from
      ' gds.V_FAC_FACTURE, make the same change here so the two views keep matching columns.
      MyBase.EnqueueWithInfo("CREATE VIEW gds.V_FAC_FACTURE_ACTIVES" & Global.System.Environment.NewLine &
        "AS" & Global.System.Environment.NewLine &
        "  SELECT f.IdFacture," & Global.System.Environment.NewLine &
        "         f.TypeTiers," & Global.System.Environment.NewLine &
        "         f.CpTiers," & Global.System.Environment.NewLine &
        "         f.NumTiers," & Global.System.Environment.NewLine &
        "         f.TypeFacture," & Global.System.Environment.NewLine &
        "         f.Annee," & Global.System.Environment.NewLine &
        "         f.NumOrdre," & Global.System.Environment.NewLine &
        "         f.Civilite," & Global.System.Environment.NewLine &
        "         f.Nom," & Global.System.Environment.NewLine &
        "         f.Adresse," & Global.System.Environment.NewLine &
        "         f.Adresse2," & Global.System.Environment.NewLine &
        "         f.CodePostal," & Global.System.Environment.NewLine &
        "         f.Ville," & Global.System.Environment.NewLine &
        "         f.CdOrganisme," & Global.System.Environment.NewLine &
        "         f.DtCreation," & Global.System.Environment.NewLine &
        "         f.UserCreation," & Global.System.Environment.NewLine &
        "         f.OrigineCreation," & Global.System.Environment.NewLine &
        "         f.DtMiseEnFact," & Global.System.Environment.NewLine &
        "         f.CdDemandeFact," & Global.System.Environment.NewLine &
        "         f.DtLimitePaiement," & Global.System.Environment.NewLine &
        "         f.DtTitre," & Global.System.Environment.NewLine &
        "         f.NumTitre," & Global.System.Environment.NewLine &
        "         f.AnneeTitre," & Global.System.Environment.NewLine &
        "         f.Annule," & Global.System.Environment.NewLine &
        "         f.Statut," & Global.System.Environment.NewLine &
        "         f.DtAnnulation," & Global.System.Environment.NewLine &
        "         f.MotifAnnulation," & Global.System.Environment.NewLine &
        "         f.UserAnnulation," & Global.System.Environment.NewLine &
        "         f.Observations," & Global.System.Environment.NewLine &
        "         f.SectCL," & Global.System.Environment.NewLine &
        "         f.MoisCL," & Global.System.Environment.NewLine &
        "         f.CdCommande," & Global.System.Environment.NewLine &
        "         f.CdComplCotisation," & Global.System.Environment.NewLine &
        "         f.CdPrestation," & Global.System.Environment.NewLine &
        "         f.CdLotPaiements," & Global.System.Environment.NewLine &
        "         f.OrdreLotPaiements," & Global.System.Environment.NewLine &
        "         f.CodePrestation," & Global.System.Environment.NewLine &
        "         f.CategoriePrestation," & Global.System.Environment.NewLine &
        "         f.LibPrestation," & Global.System.Environment.NewLine &
        "         f.LibTypeFacture," & Global.System.Environment.NewLine &
        "         f.LibOrigineCreation," & Global.System.Environment.NewLine &
        "         f.LibStatutLong," & Global.System.Environment.NewLine &
        "         f.LibStatutCourt," & Global.System.Environment.NewLine &
        "         f.LibOrganismeNomCourt," & Global.System.Environment.NewLine &
        "         f.LibOrganismeNomLong," & Global.System.Environment.NewLine &
        "         f.NbArticles," & Global.System.Environment.NewLine &
        "         f.FactureBrutHT," & Global.System.Environment.NewLine &
        "         f.FactureBrutTVA," & Global.System.Environment.NewLine &
        "         f.FactureBrutTTC," & Global.System.Environment.NewLine &
        "         f.FactureRemiseHT," & Global.System.Environment.NewLine &
        "         f.FactureRemiseTVA," & Global.System.Environment.NewLine &
        "         f.FactureRemiseTTC," & Global.System.Environment.NewLine &
        "         f.FactureTotalHT," & Global.System.Environment.NewLine &
        "         f.FactureTotalTVA," & Global.System.Environment.NewLine &
        "         f.FactureTotalTTC," & Global.System.Environment.NewLine &
        "         f.NbPaiements," & Global.System.Environment.NewLine &
        "         f.DerniereDatePaiement," & Global.System.Environment.NewLine &
        "         f.TotalPaye," & Global.System.Environment.NewLine &
        "         f.ResteAPayer," & Global.System.Environment.NewLine &
        "         r.TarifGlobal," & Global.System.Environment.NewLine &
        "         r.PartASDA," & Global.System.Environment.NewLine &
        "         r.PartGDS," & Global.System.Environment.NewLine &
        "         r.PartFDSEA," & Global.System.Environment.NewLine &
        "         r.PartCaisseSolidarite," & Global.System.Environment.NewLine &
        "         r.PartEDE," & Global.System.Environment.NewLine &
        "         r.RemiseCotForfaitaire" & Global.System.Environment.NewLine &
        "FROM INTER_SERVICES.dbo.V_FAC_FACTURE f" & Global.System.Environment.NewLine &
        "INNER JOIN gds.V_FAC_REPARTITION_ARTICLES r" & Global.System.Environment.NewLine &
        "ON f.IdFacture = r.CdFacture" & Global.System.Environment.NewLine &
        "WHERE f.CdOrganisme='GDS67'" & Global.System.Environment.NewLine &
        "  AND f.Annule=0" & Global.System.Environment.NewLine &
        "  AND f.DtMiseEnFact Is Not NULL;")

      ' Gives one row per GDS67 payment slip (bordereau) with the breakdown parts added up over
      ' its payments. The subquery joins each FAC_PAIEMENT row to the breakdown of the invoice it
      ' pays, then groups by CdBordereau. Every payment row therefore adds its invoice's full part
      ' amounts to its slip. The outer INNER JOIN drops slips with no payment linked to an invoice
      ' in the breakdown view. SQL Server accepts ORDER BY inside a view only together with TOP,
      ' which is why TOP(100000) is present. Any rows past that count are cut off.
      MyBase.EnqueueWithInfo("CREATE VIEW gds.V_FAC_BORDEREAU" & Global.System.Environment.NewLine &
        "AS" & Global.System.Environment.NewLine &
        "  SELECT TOP(100000)" & Global.System.Environment.NewLine &
        "         bord.IDBordereau," & Global.System.Environment.NewLine &
        "         bord.Annee," & Global.System.Environment.NewLine &
        "         bord.NumOrdre," & Global.System.Environment.NewLine &
        "         bord.TypeBordereau," & Global.System.Environment.NewLine &
        "         bord.LibTypeBordereau," & Global.System.Environment.NewLine &
        "         bord.DtEmission," & Global.System.Environment.NewLine &
        "         bord.DtValidation," & Global.System.Environment.NewLine &
        "         bord.IdTypeCotisation," & Global.System.Environment.NewLine &
        "         bord.Libelle," & Global.System.Environment.NewLine &
        "         bord.MontantTotal," & Global.System.Environment.NewLine &
        "         bord.NbPaiements," & Global.System.Environment.NewLine &
        "         RepartitionTotal.TotalTarifGlobal," & Global.System.Environment.NewLine &
        "         RepartitionTotal.TotalPartGDS," & Global.System.Environment.NewLine &
        "         RepartitionTotal.TotalPartASDA," & Global.System.Environment.NewLine &
        "         RepartitionTotal.TotalPartFDSEA," & Global.System.Environment.NewLine &
        "         RepartitionTotal.TotalPartEDE," & Global.System.Environment.NewLine &
        "         RepartitionTotal.TotalPartCaisseSolidarite," & Global.System.Environment.NewLine &
        "         RepartitionTotal.TotalRemiseCotForfaitaire" & Global.System.Environment.NewLine &
        "  FROM INTER_SERVICES.dbo.V_FAC_BORDEREAU bord" & Global.System.Environment.NewLine &
        "  INNER JOIN" & Global.System.Environment.NewLine &
        "  (SELECT paiement.CdBordereau," & Global.System.Environment.NewLine &
        "          Sum(gds.V_FAC_REPARTITION_ARTICLES.TarifGlobal) AS TotalTarifGlobal," & Global.System.Environment.NewLine &
        "          Sum(gds.V_FAC_REPARTITION_ARTICLES.PartGDS) AS TotalPartGDS," & Global.System.Environment.NewLine &
        "          Sum(gds.V_FAC_REPARTITION_ARTICLES.PartASDA) AS TotalPartASDA," & Global.System.Environment.NewLine &
        "          Sum(gds.V_FAC_REPARTITION_ARTICLES.PartFDSEA) AS TotalPartFDSEA," & Global.System.Environment.NewLine &
        "          Sum(gds.V_FAC_REPARTITION_ARTICLES.PartEDE) AS TotalPartEDE," & Global.System.Environment.NewLine &
        "          Sum(gds.V_FAC_REPARTITION_ARTICLES.PartCaisseSolidarite) AS TotalPartCaisseSolidarite," & Global.System.Environment.NewLine &
        "          Sum(gds.V_FAC_REPARTITION_ARTICLES.RemiseCotForfaitaire) AS TotalRemiseCotForfaitaire" & Global.System.Environment.NewLine &
        "   FROM INTER_SERVICES.dbo.FAC_PAIEMENT paiement" & Global.System.Environment.NewLine &
        "   INNER JOIN gds.V_FAC_REPARTITION_ARTICLES" & Global.System.Environment.NewLine &
        "   ON paiement.CdFacture = gds.V_FAC_REPARTITION_ARTICLES.CdFacture" & Global.System.Environment.NewLine &
        "   GROUP BY paiement.CdBordereau" & Global.System.Environment.NewLine &
        "  ) AS RepartitionTotal" & Global.System.Environment.NewLine &
        "  ON bord.IDBordereau = RepartitionTotal.CdBordereau" & Global.System.Environment.NewLine &
        "  WHERE bord.CdOrganisme='GDS67'" & Global.System.Environment.NewLine &
        "  ORDER BY bord.Annee," & Global.System.Environment.NewLine &
        "           bord.NumOrdre;")
    End Sub

#End Region

  End Class
End Namespace
