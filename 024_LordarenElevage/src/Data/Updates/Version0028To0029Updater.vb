' Builds the SQL Server script for the 28-to-29 step and hands it to the base updater. The script
' rebuilds the invoicing views of the gds schema and the herd-count statistics of the stats
' schema. FillSqlCommands holds all the logic: it writes each statement as one string, with
' Environment.NewLine between its lines, and passes it to EnqueueWithInfo or to one of the drop
' and index helpers. The order of the calls matters because later objects read earlier ones. The
' four COTIS pivot views feed V_FAC_COTISATION and V_FAC_BORDEREAU, and both statistics loaders
' exist before belterex.sp_SPGLAF_VS_MVT is altered to call them.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
  ''' <summary>
  ''' Sealed and visible only inside its assembly. Beyond the statement list, its behavior comes
  ''' from BaseSqlServerUpdater, which receives each statement through the Enqueue helpers called
  ''' below.
  ''' </summary>
  Friend NotInheritable Class Version0028To0029Updater
    Inherits BaseSqlServerUpdater

    Public Sub New() ' NOSONAR
      ' A fresh EdeDataWorker and EdeDataChecker go to the base class together with 28 and 29, the
      ' same pair of numbers the class name carries. The constructor takes no arguments, so every
      ' instance is set up identically.
      MyBase.New(EdeDataWorker.NewInstance(), new EdeDataChecker(), 28, 29)
    End Sub

    ''' <summary>
    ''' Builds the whole script in source order, one Enqueue call per statement. Moving a call can
    ''' make a CREATE VIEW run before a view it selects from exists, and SQL Server rejects that.
    ''' The text is fixed at this point; the only SQL assembled at run time is the statement built
    ''' inside sp_Update_BOVINS_EFFECTIF_MOIS_Categorie.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' Redefines the per-article view that all four pivot views below read. Amounts are computed
      ' per article line and converted to money: TotalHT = NbElement × MontantUnitHT, TotalTVA =
      ' TotalHT × TauxTVA, and TotalTTC = TotalHT + TotalTVA, so the rate is applied as a
      ' fraction. For example, 3 elements at 10.00 with a rate of 0.2 give 30.00, 6.00 and 36.00.
      ' Every join is inner, so an article with no matching tariff, reference or category row
      ' drops out of every total below. Only invoices whose CdOrganisme is 'GDS67' are kept.
      EnqueueWithInfo("ALTER VIEW gds.V_FAC_ARTICLE" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT a.CdFacture," & Environment.NewLine &
"         a.IdArticle," & Environment.NewLine &
"         a.NbElement," & Environment.NewLine &
"         t.Libelle," & Environment.NewLine &
"         t.MontantUnitHT," & Environment.NewLine &
"         t.TauxTVA," & Environment.NewLine &
"         CONVERT(money,(a.NbElement*t.MontantUnitHT)) AS TotalHT," & Environment.NewLine &
"         CONVERT(money,((a.NbElement*t.MontantUnitHT)*t.TauxTVA)) AS TotalTVA," & Environment.NewLine &
"         CONVERT(money,((a.NbElement*t.MontantUnitHT)+((a.NbElement*t.MontantUnitHT)*t.TauxTVA))) AS TotalTTC," & Environment.NewLine &
"         a.Observations," & Environment.NewLine &
"         t.IdTarifArticle," & Environment.NewLine &
"         r.IdReference," & Environment.NewLine &
"         r.LibReference," & Environment.NewLine &
"         c.IdCategorie," & Environment.NewLine &
"         c.LibCategorie" & Environment.NewLine &
"  FROM INTER_SERVICES.dbo.FAC_FACTURE f" & Environment.NewLine &
"  INNER JOIN INTER_SERVICES.dbo.FAC_ARTICLE a" & Environment.NewLine &
"  ON (f.IDFacture = a.CdFacture)" & Environment.NewLine &
"  INNER JOIN INTER_SERVICES.dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
"  ON (a.CdTarifArticle = t.IdTarifArticle)" & Environment.NewLine &
"  INNER JOIN INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES r" & Environment.NewLine &
"  ON (t.CdCategorie = r.CdCategorie) AND (t.CdOrganisme = r.CdOrganisme) AND (t.CdReference = r.IdReference)" & Environment.NewLine &
"  INNER JOIN INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE c" & Environment.NewLine &
"  ON (r.CdOrganisme = c.CdOrganisme) AND (r.CdCategorie = c.IdCategorie)" & Environment.NewLine &
"  WHERE f.CdOrganisme='GDS67';")

      ' These gds invoice views and the old repartition view are removed here. V_FAC_COTISATION
      ' and V_FAC_COTISATION_ACTIVES, created below, read INTER_SERVICES.dbo.V_FAC_FACTURE and the
      ' new COTIS pivot views instead.
      EnqueueDropView("gds.V_FAC_FACTURE_ACTIVES", True)
      EnqueueDropView("gds.V_FAC_FACTURE", True)
      EnqueueDropView("gds.V_FAC_REPARTITION_ARTICLES", True)

      ' Turns article rows into one row per invoice, with one quantity column per reference code.
      ' PIVOT groups by every column of V_FAC_ARTICLE that is neither pivoted nor aggregated,
      ' which still includes IdArticle, Libelle and the amounts, so its rows are split at least as
      ' finely as IdArticle. The outer SUM with GROUP BY CdFacture then folds them into one row
      ' per invoice. Example: an invoice with a GLOBAL article of NbElement 1 and a GDS article of
      ' NbElement 2 yields TarifGlobal_NB 1 and PartGDS_NB 2. The other five columns are NULL, not
      ' 0. Reference codes outside the seven listed are ignored.
      EnqueueWithInfo("CREATE VIEW gds.V_FAC_REPARTITION_ARTICLES_COTIS_NB" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT CdFacture," & Environment.NewLine &
"       SUM([GLOBAL]) AS TarifGlobal_NB," & Environment.NewLine &
"       SUM([GDS]) AS PartGDS_NB," & Environment.NewLine &
"       SUM([ASDA]) AS PartASDA_NB," & Environment.NewLine &
"       SUM([FDSEA]) AS PartFDSEA_NB," & Environment.NewLine &
"       SUM([EDE]) AS PartEDE_NB," & Environment.NewLine &
"       SUM([CASOL]) AS PartCaisseSolidarite_NB," & Environment.NewLine &
"       SUM([REMCOTFORF]) AS RemiseCotForfaitaire_NB" & Environment.NewLine &
"  FROM gds.V_FAC_ARTICLE art" & Environment.NewLine &
"  PIVOT (SUM([NbElement]) FOR IdReference IN ([GLOBAL], [GDS], [ASDA], [FDSEA], [EDE], [CASOL], [REMCOTFORF])) AS ArticleRefs" & Environment.NewLine &
"  GROUP BY CdFacture;")

      ' The same pivot applied to TotalHT, so each column holds the invoice's pre-tax amount for
      ' that code, or NULL when the invoice has no article of that code. The _NB, _HT, _TVA and
      ' _TTC suffixes keep the four views' column names distinct. V_FAC_COTISATION needs that,
      ' because a view cannot expose two columns with the same name.
      EnqueueWithInfo("CREATE VIEW gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalHT" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT CdFacture," & Environment.NewLine &
"       SUM([GLOBAL]) AS TarifGlobal_HT," & Environment.NewLine &
"       SUM([GDS]) AS PartGDS_HT," & Environment.NewLine &
"       SUM([ASDA]) AS PartASDA_HT," & Environment.NewLine &
"       SUM([FDSEA]) AS PartFDSEA_HT," & Environment.NewLine &
"       SUM([EDE]) AS PartEDE_HT," & Environment.NewLine &
"       SUM([CASOL]) AS PartCaisseSolidarite_HT," & Environment.NewLine &
"       SUM([REMCOTFORF]) AS RemiseCotForfaitaire_HT" & Environment.NewLine &
"  FROM gds.V_FAC_ARTICLE art" & Environment.NewLine &
"  PIVOT (SUM([TotalHT]) FOR IdReference IN ([GLOBAL], [GDS], [ASDA], [FDSEA], [EDE], [CASOL], [REMCOTFORF])) AS ArticleRefs" & Environment.NewLine &
"  GROUP BY CdFacture;")

      ' Pivots TotalTVA per code. Each line's tax is converted to money before the sums, so a part
      ' here is a sum of per-line rounded values rather than tax computed once on the summed HT.
      EnqueueWithInfo("CREATE VIEW gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalTVA" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT CdFacture," & Environment.NewLine &
"       SUM([GLOBAL]) AS TarifGlobal_TVA," & Environment.NewLine &
"       SUM([GDS]) AS PartGDS_TVA," & Environment.NewLine &
"       SUM([ASDA]) AS PartASDA_TVA," & Environment.NewLine &
"       SUM([FDSEA]) AS PartFDSEA_TVA," & Environment.NewLine &
"       SUM([EDE]) AS PartEDE_TVA," & Environment.NewLine &
"       SUM([CASOL]) AS PartCaisseSolidarite_TVA," & Environment.NewLine &
"       SUM([REMCOTFORF]) AS RemiseCotForfaitaire_TVA" & Environment.NewLine &
"  FROM gds.V_FAC_ARTICLE art" & Environment.NewLine &
"  PIVOT (SUM([TotalTVA]) FOR IdReference IN ([GLOBAL], [GDS], [ASDA], [FDSEA], [EDE], [CASOL], [REMCOTFORF])) AS ArticleRefs" & Environment.NewLine &
"  GROUP BY CdFacture;")

      ' Pivots TotalTTC per code. V_FAC_BORDEREAU below also sums these TTC parts per payment
      ' slip, so renaming a column here, or changing the reference list, affects both views.
      EnqueueWithInfo("CREATE VIEW gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalTTC" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT CdFacture," & Environment.NewLine &
"       SUM([GLOBAL]) AS TarifGlobal_TTC," & Environment.NewLine &
"       SUM([GDS]) AS PartGDS_TTC," & Environment.NewLine &
"       SUM([ASDA]) AS PartASDA_TTC," & Environment.NewLine &
"       SUM([FDSEA]) AS PartFDSEA_TTC," & Environment.NewLine &
"       SUM([EDE]) AS PartEDE_TTC," & Environment.NewLine &
"       SUM([CASOL]) AS PartCaisseSolidarite_TTC," & Environment.NewLine &
"       SUM([REMCOTFORF]) AS RemiseCotForfaitaire_TTC" & Environment.NewLine &
"  FROM gds.V_FAC_ARTICLE art" & Environment.NewLine &
"  PIVOT (SUM([TotalTTC]) FOR IdReference IN ([GLOBAL], [GDS], [ASDA], [FDSEA], [EDE], [CASOL], [REMCOTFORF])) AS ArticleRefs" & Environment.NewLine &
"  GROUP BY CdFacture;")

      ' Joins every GDS67 invoice from the shared V_FAC_FACTURE view to its four pivoted
      ' breakdowns, giving count, HT, TVA and TTC side by side for each code. The joins are inner
      ' on IdFacture = CdFacture, so an invoice appears only if V_FAC_ARTICLE yields at least one
      ' article for it. If none of that invoice's articles carries one of the seven codes, it
      ' still appears, with every breakdown column NULL.
      EnqueueWithInfo("CREATE VIEW gds.V_FAC_COTISATION" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT f.IdFacture," & Environment.NewLine &
"         f.TypeTiers," & Environment.NewLine &
"         f.CpTiers," & Environment.NewLine &
"         f.NumTiers," & Environment.NewLine &
"         f.TypeFacture," & Environment.NewLine &
"         f.Annee," & Environment.NewLine &
"         f.NumOrdre," & Environment.NewLine &
"         f.Civilite," & Environment.NewLine &
"         f.Nom," & Environment.NewLine &
"         f.Adresse," & Environment.NewLine &
"         f.Adresse2," & Environment.NewLine &
"         f.CodePostal," & Environment.NewLine &
"         f.Ville," & Environment.NewLine &
"         f.CdOrganisme," & Environment.NewLine &
"         f.DtCreation," & Environment.NewLine &
"         f.UserCreation," & Environment.NewLine &
"         f.OrigineCreation," & Environment.NewLine &
"         f.DtMiseEnFact," & Environment.NewLine &
"         f.CdDemandeFact," & Environment.NewLine &
"         f.DtLimitePaiement," & Environment.NewLine &
"         f.DtTitre," & Environment.NewLine &
"         f.NumTitre," & Environment.NewLine &
"         f.AnneeTitre," & Environment.NewLine &
"         f.Annule," & Environment.NewLine &
"         f.Statut," & Environment.NewLine &
"         f.DtAnnulation," & Environment.NewLine &
"         f.MotifAnnulation," & Environment.NewLine &
"         f.UserAnnulation," & Environment.NewLine &
"         f.Observations," & Environment.NewLine &
"         f.SectCL," & Environment.NewLine &
"         f.MoisCL," & Environment.NewLine &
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
"         rTotNB.TarifGlobal_NB," & Environment.NewLine &
"         rTotHT.TarifGlobal_HT," & Environment.NewLine &
"         rTotTVA.TarifGlobal_TVA," & Environment.NewLine &
"         rTotTTC.TarifGlobal_TTC," & Environment.NewLine &
"         rTotNB.PartASDA_NB," & Environment.NewLine &
"         rTotHT.PartASDA_HT," & Environment.NewLine &
"         rTotTVA.PartASDA_TVA," & Environment.NewLine &
"         rTotTTC.PartASDA_TTC," & Environment.NewLine &
"         rTotNB.PartGDS_NB," & Environment.NewLine &
"         rTotHT.PartGDS_HT," & Environment.NewLine &
"         rTotTVA.PartGDS_TVA," & Environment.NewLine &
"         rTotTTC.PartGDS_TTC," & Environment.NewLine &
"         rTotNB.PartFDSEA_NB," & Environment.NewLine &
"         rTotHT.PartFDSEA_HT," & Environment.NewLine &
"         rTotTVA.PartFDSEA_TVA," & Environment.NewLine &
"         rTotTTC.PartFDSEA_TTC," & Environment.NewLine &
"         rTotNB.PartCaisseSolidarite_NB," & Environment.NewLine &
"         rTotHT.PartCaisseSolidarite_HT," & Environment.NewLine &
"         rTotTVA.PartCaisseSolidarite_TVA," & Environment.NewLine &
"         rTotTTC.PartCaisseSolidarite_TTC," & Environment.NewLine &
"         rTotNB.PartEDE_NB," & Environment.NewLine &
"         rTotHT.PartEDE_HT," & Environment.NewLine &
"         rTotTVA.PartEDE_TVA," & Environment.NewLine &
"         rTotTTC.PartEDE_TTC," & Environment.NewLine &
"         rTotNB.RemiseCotForfaitaire_NB," & Environment.NewLine &
"         rTotHT.RemiseCotForfaitaire_HT," & Environment.NewLine &
"         rTotTVA.RemiseCotForfaitaire_TVA," & Environment.NewLine &
"         rTotTTC.RemiseCotForfaitaire_TTC" & Environment.NewLine &
"FROM INTER_SERVICES.dbo.V_FAC_FACTURE f" & Environment.NewLine &
"INNER JOIN gds.V_FAC_REPARTITION_ARTICLES_COTIS_NB rTotNB" & Environment.NewLine &
"ON f.IdFacture = rTotNB.CdFacture" & Environment.NewLine &
"INNER JOIN gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalHT rTotHT" & Environment.NewLine &
"ON f.IdFacture = rTotHT.CdFacture" & Environment.NewLine &
"INNER JOIN gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalTVA rTotTVA" & Environment.NewLine &
"ON f.IdFacture = rTotTVA.CdFacture" & Environment.NewLine &
"INNER JOIN gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalTTC rTotTTC" & Environment.NewLine &
"ON f.IdFacture = rTotTTC.CdFacture" & Environment.NewLine &
"WHERE f.CdOrganisme='GDS67';")

      ' Keeps only rows of V_FAC_COTISATION with Annule = 0 and a DtMiseEnFact value. SELECT *
      ' fixes the column list when the view is created, so columns added to V_FAC_COTISATION later
      ' do not show here until this view is refreshed or recreated.
      EnqueueWithInfo("CREATE VIEW gds.V_FAC_COTISATION_ACTIVES" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT *" & Environment.NewLine &
"  FROM gds.V_FAC_COTISATION c" & Environment.NewLine &
"  WHERE c.Annule=0" & Environment.NewLine &
"    AND c.DtMiseEnFact Is Not NULL;")

      ' Lists the GDS67 tariff lines with their category, reference and account numbers. The
      ' budget and analytic accounts use LEFT JOIN, so a tariff without them is still listed, with
      ' NULL account numbers. The reference and category joins are inner and drop tariffs that
      ' have no match. SQL Server allows ORDER BY inside a view only together with TOP, so
      ' TOP(100000) is what lets the ordering stand, and it also caps the view at 100000 rows.
      EnqueueWithInfo("ALTER VIEW gds.V_FAC_TARIF" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT TOP(100000)" & Environment.NewLine &
"         c.IdCategorie," & Environment.NewLine &
"         c.LibCategorie," & Environment.NewLine &
"         r.IDReference," & Environment.NewLine &
"         r.LibReference," & Environment.NewLine &
"         bud.NumCompte AS CompteBudgetaire," & Environment.NewLine &
"         ana.NumCompte AS CompteAnalytique," & Environment.NewLine &
"         t.IdTarifArticle," & Environment.NewLine &
"         t.Libelle," & Environment.NewLine &
"         t.MontantUnitHT," & Environment.NewLine &
"         t.TauxTVA," & Environment.NewLine &
"         t.DtDebValidite," & Environment.NewLine &
"         t.DtFinValidite" & Environment.NewLine &
"FROM INTER_SERVICES.dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
"INNER JOIN INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES r" & Environment.NewLine &
" ON (t.CdCategorie = r.CdCategorie) AND (t.CdOrganisme = r.CdOrganisme) AND (t.CdReference = r.IdReference)" & Environment.NewLine &
"INNER JOIN INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE c" & Environment.NewLine &
" ON (r.CdOrganisme = c.CdOrganisme) AND (r.CdCategorie = c.IdCategorie)" & Environment.NewLine &
"LEFT JOIN INTER_SERVICES.dbo.FAC_COMPTE_BUDGETAIRE bud" & Environment.NewLine &
" ON (t.CdCompteBudgetaire = bud.IdCompteBudgetaire)" & Environment.NewLine &
"LEFT JOIN INTER_SERVICES.dbo.FAC_COMPTE_ANALYTIQUE ana" & Environment.NewLine &
" ON (t.CdCompteAnalytique = ana.IdCompteAnalytique)" & Environment.NewLine &
"WHERE t.CdOrganisme='GDS67'" & Environment.NewLine &
"ORDER BY c.IdCategorie," & Environment.NewLine &
"         r.IdReference," & Environment.NewLine &
"         t.DtDebValidite;")

      ' Pairs each payment's invoice with its payment slip, for slips whose CdOrganisme is
      ' 'GDS67'. There is no DISTINCT, so an invoice with several payments on the same slip gives
      ' one row per payment.
      EnqueueWithInfo("CREATE VIEW gds.V_LIAISON_FACTURE_BORDEREAU" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT p.CdFacture," & Environment.NewLine &
"         p.CdBordereau" & Environment.NewLine &
"  FROM INTER_SERVICES.dbo.FAC_PAIEMENT p" & Environment.NewLine &
"  INNER JOIN INTER_SERVICES.dbo.FAC_BORDEREAU b" & Environment.NewLine &
"  ON (p.CdBordereau=b.IdBordereau)" & Environment.NewLine &
"  WHERE b.CdOrganisme='GDS67';")

      ' Adds to the shared slip view the TTC totals per reference code. The inner query joins each
      ' payment to its invoice's TTC breakdown and sums by slip, so the sum runs over payment
      ' rows: an invoice paid in two rows of one slip adds its breakdown twice. The inner join
      ' drops slips that have no payment whose invoice appears in the TTC pivot view. SUM skips
      ' NULLs, so a code that none of a slip's invoices carries comes out NULL, not 0. TOP again
      ' allows the ORDER BY.
      EnqueueWithInfo("ALTER VIEW gds.V_FAC_BORDEREAU" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT TOP(100000)" & Environment.NewLine &
"         bord.IDBordereau," & Environment.NewLine &
"         bord.CdCampagne AS AnneeCampagne," & Environment.NewLine &
"         bord.AnneeCompta," & Environment.NewLine &
"         bord.NumOrdre," & Environment.NewLine &
"         bord.TypeBordereau," & Environment.NewLine &
"         bord.LibTypeBordereau," & Environment.NewLine &
"         bord.DtEmission," & Environment.NewLine &
"         bord.DtValidation," & Environment.NewLine &
"         bord.IdTypeCotisation," & Environment.NewLine &
"         bord.Libelle," & Environment.NewLine &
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
"          Sum(rep.TarifGlobal_TTC) AS TotalTarifGlobal," & Environment.NewLine &
"          Sum(rep.PartGDS_TTC) AS TotalPartGDS," & Environment.NewLine &
"          Sum(rep.PartASDA_TTC) AS TotalPartASDA," & Environment.NewLine &
"          Sum(rep.PartFDSEA_TTC) AS TotalPartFDSEA," & Environment.NewLine &
"          Sum(rep.PartEDE_TTC) AS TotalPartEDE," & Environment.NewLine &
"          Sum(rep.PartCaisseSolidarite_TTC) AS TotalPartCaisseSolidarite," & Environment.NewLine &
"          Sum(rep.RemiseCotForfaitaire_TTC) AS TotalRemiseCotForfaitaire" & Environment.NewLine &
"   FROM INTER_SERVICES.dbo.FAC_PAIEMENT paiement" & Environment.NewLine &
"   INNER JOIN gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalTTC rep" & Environment.NewLine &
"   ON paiement.CdFacture = rep.CdFacture" & Environment.NewLine &
"   GROUP BY paiement.CdBordereau" & Environment.NewLine &
"  ) AS RepartitionTotal" & Environment.NewLine &
"  ON bord.IDBordereau = RepartitionTotal.CdBordereau" & Environment.NewLine &
"  WHERE bord.CdOrganisme='GDS67'" & Environment.NewLine &
"  ORDER BY bord.AnneeCompta," & Environment.NewLine &
"           bord.NumOrdre;")


      ' The procedure and the table are dropped and recreated rather than altered. The procedure
      ' is created again only after the new table exists, since it truncates and fills that table.
      EnqueueDropProcedure("stats.sp_Load_BOVINS_DETAIL_EFFECTIF", True)
      ' Any rows already stored are discarded with the table. The new table stays empty until
      ' sp_Load_BOVINS_DETAIL_EFFECTIF runs, which belterex.sp_SPGLAF_VS_MVT does once it is
      ' altered at the end of this script.
      EnqueueDropTable("stats.BOVINS_DETAIL_EFFECTIF", True)

      ' One row per herd, keyed on CpCheptel plus Cheptel. It holds nine count cells (Genisse,
      ' Vache and Male, each for Lait, Viande and Mixte), six partial totals, a grand Total and
      ' DtDebutBovin. Every column is NOT NULL, which is why the loader inserts explicit zeros
      ' before the counts are filled. The table is placed on the EDE filegroup.
      EnqueueWithInfo("CREATE TABLE [stats].[BOVINS_DETAIL_EFFECTIF] (" & Environment.NewLine &
"  [CpCheptel] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [GenisseLait] int NOT NULL," & Environment.NewLine &
"  [VacheLait] int NOT NULL," & Environment.NewLine &
"  [MaleLait] int NOT NULL," & Environment.NewLine &
"  [GenisseViande] int NOT NULL," & Environment.NewLine &
"  [VacheViande] int NOT NULL," & Environment.NewLine &
"  [MaleViande] int NOT NULL," & Environment.NewLine &
"  [GenisseMixte] int NOT NULL," & Environment.NewLine &
"  [VacheMixte] int NOT NULL," & Environment.NewLine &
"  [MaleMixte] int NOT NULL," & Environment.NewLine &
"  [TotalGenisses] int NOT NULL," & Environment.NewLine &
"  [TotalVaches] int NOT NULL," & Environment.NewLine &
"  [TotalMales] int NOT NULL," & Environment.NewLine &
"  [TotalLait] int NOT NULL," & Environment.NewLine &
"  [TotalViande] int NOT NULL," & Environment.NewLine &
"  [TotalMixte] int NOT NULL," & Environment.NewLine &
"  [Total] int NOT NULL," & Environment.NewLine &
"  [DtDebutBovin] datetime NOT NULL," & Environment.NewLine &
"  CONSTRAINT [BOVINS_DETAIL_EFFECTIF_pk] PRIMARY KEY CLUSTERED ([CpCheptel], [Cheptel])" & Environment.NewLine &
")" & Environment.NewLine &
"ON [EDE]")

      ' Rebuilds the herd detail table in four steps. First it truncates the table. Next it
      ' inserts one zeroed row per herd in belterex.V_MVT_ELEVEUR_BOVIN_ACTIF that has a matching
      ' Espece 'B' production period; that period's TDDebPr becomes DtDebutBovin. Then nine
      ' stats.sp_Update_Effectif_Bovin calls each name one count column through @FieldName, and
      ' the totals follow. The primary key makes the insert fail if the join returns a herd twice.
      ' The totals must come last and in this order, because Total adds the three type totals set
      ' just before it. For example, 4 + 2 + 1 gives Total 7.
      EnqueueWithInfo("CREATE PROCEDURE stats.sp_Load_BOVINS_DETAIL_EFFECTIF" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
Environment.NewLine &
"     /* Effacement de la table */" & Environment.NewLine &
"     TRUNCATE TABLE stats.BOVINS_DETAIL_EFFECTIF;" & Environment.NewLine &
Environment.NewLine &
"     /* Création d'une ligne par cheptel bovin ayant des animaux */" & Environment.NewLine &
"     INSERT INTO stats.BOVINS_DETAIL_EFFECTIF" & Environment.NewLine &
"            (CpCheptel, Cheptel," & Environment.NewLine &
"             GenisseLait, VacheLait, MaleLait," & Environment.NewLine &
"             GenisseViande, VacheViande, MaleViande," & Environment.NewLine &
"             GenisseMixte, VacheMixte, MaleMixte," & Environment.NewLine &
"             TotalGenisses, TotalVaches, TotalMales," & Environment.NewLine &
"             TotalLait, TotalViande, TotalMixte," & Environment.NewLine &
"             Total, DtDebutBovin)" & Environment.NewLine &
"    SELECT mv.CpCheptel, mv.Cheptel," & Environment.NewLine &
"           0, 0, 0," & Environment.NewLine &
"           0, 0, 0," & Environment.NewLine &
"           0, 0, 0," & Environment.NewLine &
"           0, 0, 0," & Environment.NewLine &
"           0, 0, 0," & Environment.NewLine &
"           0, pr.TDDebPr" & Environment.NewLine &
"     FROM belterex.V_MVT_ELEVEUR_BOVIN_ACTIF mv" & Environment.NewLine &
"     INNER JOIN belterex.V_Max_PeriodeProduction pr" & Environment.NewLine &
"     ON (mv.Cheptel = pr.Cheptel) AND (mv.CpCheptel = pr.CpCheptel)" & Environment.NewLine &
"     WHERE (pr.Espece='B');" & Environment.NewLine &
Environment.NewLine &
"     /* Mise à jour des génisses */" & Environment.NewLine &
"     EXEC stats.sp_Update_Effectif_Bovin @FieldName='GenisseLait', @AvecVelage='0', @Sexe='2', @TypeProduction='1';" & Environment.NewLine &
"     EXEC stats.sp_Update_Effectif_Bovin @FieldName='GenisseViande', @AvecVelage='0', @Sexe='2', @TypeProduction='2';" & Environment.NewLine &
"     EXEC stats.sp_Update_Effectif_Bovin @FieldName='GenisseMixte', @AvecVelage='0', @Sexe='2', @TypeProduction='3';" & Environment.NewLine &
Environment.NewLine &
"     /* Mise à jour des vaches */" & Environment.NewLine &
"     EXEC stats.sp_Update_Effectif_Bovin @FieldName='VacheLait', @AvecVelage='1', @Sexe='2', @TypeProduction='1';" & Environment.NewLine &
"     EXEC stats.sp_Update_Effectif_Bovin @FieldName='VacheViande', @AvecVelage='1', @Sexe='2', @TypeProduction='2';" & Environment.NewLine &
"     EXEC stats.sp_Update_Effectif_Bovin @FieldName='VacheMixte', @AvecVelage='1', @Sexe='2', @TypeProduction='3';" & Environment.NewLine &
Environment.NewLine &
"     /* Mise à jour des males */" & Environment.NewLine &
"     EXEC stats.sp_Update_Effectif_Bovin @FieldName='MaleLait', @AvecVelage='0', @Sexe='1', @TypeProduction='1';" & Environment.NewLine &
"     EXEC stats.sp_Update_Effectif_Bovin @FieldName='MaleViande', @AvecVelage='0', @Sexe='1', @TypeProduction='2';" & Environment.NewLine &
"     EXEC stats.sp_Update_Effectif_Bovin @FieldName='MaleMixte', @AvecVelage='0', @Sexe='1', @TypeProduction='3';" & Environment.NewLine &
Environment.NewLine &
"     /* Totaux */" & Environment.NewLine &
"     UPDATE stats.BOVINS_DETAIL_EFFECTIF SET TotalGenisses = (GenisseLait + GenisseViande + GenisseMixte);" & Environment.NewLine &
"     UPDATE stats.BOVINS_DETAIL_EFFECTIF SET TotalVaches = (VacheLait + VacheViande + VacheMixte);" & Environment.NewLine &
"     UPDATE stats.BOVINS_DETAIL_EFFECTIF SET TotalMales = (MaleLait + MaleViande + MaleMixte);" & Environment.NewLine &
"     UPDATE stats.BOVINS_DETAIL_EFFECTIF SET TotalLait = (GenisseLait + VacheLait + MaleLait);" & Environment.NewLine &
"     UPDATE stats.BOVINS_DETAIL_EFFECTIF SET TotalViande = (GenisseViande + VacheViande + MaleViande);" & Environment.NewLine &
"     UPDATE stats.BOVINS_DETAIL_EFFECTIF SET TotalMixte = (GenisseMixte + VacheMixte + MaleMixte);" & Environment.NewLine &
"     UPDATE stats.BOVINS_DETAIL_EFFECTIF SET Total = (TotalLait + TotalViande + TotalMixte);" & Environment.NewLine &
Environment.NewLine &
"END")

      ' The three monthly-count procedures are dropped callers first (loader, per-date loader,
      ' category updater), then the table. Below they are recreated in the reverse order: table,
      ' index, category updater, per-date loader, then the top-level loader.
      EnqueueDropProcedure("stats.sp_Load_BOVINS_EFFECTIF_MOIS", True)
      EnqueueDropProcedure("stats.sp_subLoad_BOVINS_EFFECTIF_MOIS", True)
      EnqueueDropProcedure("stats.sp_Update_BOVINS_EFFECTIF_MOIS_Categorie", True)
      ' As with the detail table, existing monthly rows are discarded.
      ' sp_Load_BOVINS_EFFECTIF_MOIS rebuilds the whole history from its start date on every run,
      ' so no rows are carried over.
      EnqueueDropTable("stats.BOVINS_EFFECTIF_MOIS", True)

      ' One row per processing date and herd, keyed on Date, CpCheptel and Cheptel, so a herd can
      ' be loaded only once per date. Each count column name is MA or GE, then LA, VI or MI, then
      ' the age band in months that sp_subLoad passes for it. The three VACHES columns and the
      ' totals follow. Counts are smallint, so a value above 32767 in any cell makes the insert or
      ' update fail.
      EnqueueWithInfo("CREATE TABLE [stats].[BOVINS_EFFECTIF_MOIS] (" & Environment.NewLine &
"  [Jour] smallint NOT NULL," & Environment.NewLine &
"  [Mois] smallint NOT NULL," & Environment.NewLine &
"  [Annee] smallint NOT NULL," & Environment.NewLine &
"  [Date] datetime NOT NULL," & Environment.NewLine &
"  [CpCheptel] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [MA_LA_0_3] smallint NOT NULL," & Environment.NewLine &
"  [MA_VI_0_3] smallint NOT NULL," & Environment.NewLine &
"  [MA_MI_0_3] smallint NOT NULL," & Environment.NewLine &
"  [MA_LA_3_6] smallint NOT NULL," & Environment.NewLine &
"  [MA_VI_3_6] smallint NOT NULL," & Environment.NewLine &
"  [MA_MI_3_6] smallint NOT NULL," & Environment.NewLine &
"  [MA_LA_6_12] smallint NOT NULL," & Environment.NewLine &
"  [MA_VI_6_12] smallint NOT NULL," & Environment.NewLine &
"  [MA_MI_6_12] smallint NOT NULL," & Environment.NewLine &
"  [MA_LA_12_18] smallint NOT NULL," & Environment.NewLine &
"  [MA_VI_12_18] smallint NOT NULL," & Environment.NewLine &
"  [MA_MI_12_18] smallint NOT NULL," & Environment.NewLine &
"  [MA_LA_18_24] smallint NOT NULL," & Environment.NewLine &
"  [MA_VI_18_24] smallint NOT NULL," & Environment.NewLine &
"  [MA_MI_18_24] smallint NOT NULL," & Environment.NewLine &
"  [MA_LA_24] smallint NOT NULL," & Environment.NewLine &
"  [MA_VI_24] smallint NOT NULL," & Environment.NewLine &
"  [MA_MI_24] smallint NOT NULL," & Environment.NewLine &
"  [GE_LA_0_3] smallint NOT NULL," & Environment.NewLine &
"  [GE_VI_0_3] smallint NOT NULL," & Environment.NewLine &
"  [GE_MI_0_3] smallint NOT NULL," & Environment.NewLine &
"  [GE_LA_3_6] smallint NOT NULL," & Environment.NewLine &
"  [GE_VI_3_6] smallint NOT NULL," & Environment.NewLine &
"  [GE_MI_3_6] smallint NOT NULL," & Environment.NewLine &
"  [GE_LA_6_12] smallint NOT NULL," & Environment.NewLine &
"  [GE_VI_6_12] smallint NOT NULL," & Environment.NewLine &
"  [GE_MI_6_12] smallint NOT NULL," & Environment.NewLine &
"  [GE_LA_12_18] smallint NOT NULL," & Environment.NewLine &
"  [GE_VI_12_18] smallint NOT NULL," & Environment.NewLine &
"  [GE_MI_12_18] smallint NOT NULL," & Environment.NewLine &
"  [GE_LA_18_24] smallint NOT NULL," & Environment.NewLine &
"  [GE_VI_18_24] smallint NOT NULL," & Environment.NewLine &
"  [GE_MI_18_24] smallint NOT NULL," & Environment.NewLine &
"  [GE_LA_24] smallint NOT NULL," & Environment.NewLine &
"  [GE_VI_24] smallint NOT NULL," & Environment.NewLine &
"  [GE_MI_24] smallint NOT NULL," & Environment.NewLine &
"  [VACHES_LA] smallint NOT NULL," & Environment.NewLine &
"  [VACHES_VI] smallint NOT NULL," & Environment.NewLine &
"  [VACHES_MI] smallint NOT NULL," & Environment.NewLine &
"  [GE_LA_TOT] smallint NOT NULL," & Environment.NewLine &
"  [MA_LA_TOT] smallint NOT NULL," & Environment.NewLine &
"  [GE_VI_TOT] smallint NOT NULL," & Environment.NewLine &
"  [MA_VI_TOT] smallint NOT NULL," & Environment.NewLine &
"  [GE_MI_TOT] smallint NOT NULL," & Environment.NewLine &
"  [MA_MI_TOT] smallint NOT NULL," & Environment.NewLine &
"  [GE_TOTAL] smallint NOT NULL," & Environment.NewLine &
"  [VA_TOTAL] smallint NOT NULL," & Environment.NewLine &
"  [MA_TOTAL] smallint NOT NULL," & Environment.NewLine &
"  [TOTAL_LA] smallint NOT NULL," & Environment.NewLine &
"  [TOTAL_VI] smallint NOT NULL," & Environment.NewLine &
"  [TOTAL_MI] smallint NOT NULL," & Environment.NewLine &
"  [TOTAL] smallint NOT NULL," & Environment.NewLine &
"  CONSTRAINT [BOVINS_EFFECTIF_MOIS_pk] PRIMARY KEY CLUSTERED ([Date], [CpCheptel], [Cheptel])" & Environment.NewLine &
")" & Environment.NewLine &
"ON [EDE]")

      ' Secondary index on the split-out Jour, Mois and Annee columns, which sp_subLoad fills from
      ' the same @DtRech as Date. Lookups by calendar parts can use it instead of the clustered
      ' Date key.
      EnqueueCreateIndex("stats.BOVINS_EFFECTIF_MOIS", "BOVINS_EFFECTIF_MOIS_idx", "[Jour], [Mois], [Annee]", "INDEX")

      ' Sets the column named by @FieldName, for each herd row at @DtTraitement, to its count of
      ' animals present on that date whose race TypeProduction and Sexe match. First calving must
      ' fit @EstVache: with 0, no DtPremVelage on or before the date; with 1, calving on or before
      ' it. Births must fall within [date − AgeMax months + 1 day, date − AgeMin months], so bands
      ' never overlap: an animal born exactly 3 months before the date counts in 3_6, not 0_3.
      ' Only the column name is concatenated, since it cannot be a parameter; the values pass
      ' through sp_executesql. Herds with no match keep their 0.
      EnqueueWithInfo("CREATE PROCEDURE [stats].[sp_Update_BOVINS_EFFECTIF_MOIS_Categorie]" & Environment.NewLine &
"       @FieldName VARCHAR(20)," & Environment.NewLine &
"       @DtTraitement DATETIME," & Environment.NewLine &
"       @TypeProd TINYINT," & Environment.NewLine &
"       @Sexe CHAR(1)," & Environment.NewLine &
"       @EstVache BIT," & Environment.NewLine &
"       @AgeMin INT," & Environment.NewLine &
"       @AgeMax INT" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
Environment.NewLine &
"  DECLARE @DtNaisMin DATETIME;" & Environment.NewLine &
"  DECLARE @DtNaisMax DATETIME;" & Environment.NewLine &
Environment.NewLine &
"  SET @DtNaisMin=DATEADD(d, 1, DATEADD(m,@AgeMax*-1,@DtTraitement));" & Environment.NewLine &
"  SET @DtNaisMax=DATEADD(m,@AgeMin*-1,@DtTraitement);" & Environment.NewLine &
Environment.NewLine &
"  DECLARE @tSQL nvarchar(1000);" & Environment.NewLine &
Environment.NewLine &
"  SELECT @tSQL = 'UPDATE ef ';" & Environment.NewLine &
"  SELECT @tSQL = @tSQL + 'SET ef.[' + @FieldName + ']=rq.TotBovins ';" & Environment.NewLine &
"  SELECT @tSQL = @tSQL + 'FROM (SELECT mv.CpCheptel, mv.Cheptel, Count(mv.Bovin) AS TotBovins ';" & Environment.NewLine &
"  SELECT @tSQL = @tSQL + '      FROM belterex.MVT mv INNER JOIN ref.V_RACE ra ON mv.Race = ra.CORABO ';" & Environment.NewLine &
"  SELECT @tSQL = @tSQL + '      WHERE (mv.TDentree<=@DtTraitement) AND (mv.TDsortie IS NULL OR mv.TDsortie>@DtTraitement) ';" & Environment.NewLine &
"  SELECT @tSQL = @tSQL + '        AND (ra.TypeProduction=@TypeProd) ';" & Environment.NewLine &
"  SELECT @tSQL = @tSQL + '        AND (mv.Sexe=@Sexe) ';" & Environment.NewLine &
"  SELECT @tSQL = @tSQL + '        AND (mv.TDNais BETWEEN @DtNaisMin AND @DtNaisMax) ';" & Environment.NewLine &
"  SELECT @tSQL = @tSQL + '        AND ( ';" & Environment.NewLine &
"  SELECT @tSQL = @tSQL + '             (((mv.DtPremVelage IS NULL) OR (mv.DtPremVelage>@DtTraitement)) AND (@EstVache=0)) ';" & Environment.NewLine &
"  SELECT @tSQL = @tSQL + '              OR ';" & Environment.NewLine &
"  SELECT @tSQL = @tSQL + '             ((mv.DtPremVelage<=@DtTraitement) AND (@EstVache=1)) ';" & Environment.NewLine &
"  SELECT @tSQL = @tSQL + '            ) ';" & Environment.NewLine &
"  SELECT @tSQL = @tSQL + '        GROUP BY mv.CpCheptel, mv.Cheptel) rq ';" & Environment.NewLine &
"  SELECT @tSQL = @tSQL + 'INNER JOIN stats.BOVINS_EFFECTIF_MOIS ef ';" & Environment.NewLine &
"  SELECT @tSQL = @tSQL + 'ON ((ef.[Date]=@DtTraitement) AND (ef.CpCheptel=rq.CpCheptel) AND (ef.Cheptel=rq.Cheptel));';" & Environment.NewLine &
Environment.NewLine &
"  EXECUTE sp_executesql @tSQL, N'@DtTraitement DATETIME, @TypeProd TINYINT, @Sexe CHAR(1), @EstVache BIT, @DtNaisMin DATETIME, @DtNaisMax DATETIME'," & Environment.NewLine &
"                        @DtTraitement, @TypeProd, @Sexe, @EstVache, @DtNaisMin, @DtNaisMax" & Environment.NewLine &
Environment.NewLine &
"END")


      ' Loads one processing date. It first inserts a zeroed row per herd with at least one animal
      ' present on @DtRech (entered on or before it and not yet left), and TOTAL gets that herd's
      ' count of every present animal. This insert must come first, because the category updater
      ' only changes rows that already exist. It then makes 39 updater calls: 18 MA, 18 GE and 3
      ' VACHES. TOTAL includes animals that no category call matches, so it can exceed the sum of
      ' the category columns. The VACHES calls use ages 0 to 999 months, leaving their age window
      ' effectively open.
      EnqueueWithInfo("CREATE PROCEDURE stats.sp_subLoad_BOVINS_EFFECTIF_MOIS" & Environment.NewLine &
"       @DtRech DATETIME" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
Environment.NewLine &
"  -- Requete de chargement de tous les cheptels actifs à cette date" & Environment.NewLine &
"  INSERT INTO stats.BOVINS_EFFECTIF_MOIS" & Environment.NewLine &
"    (Jour, Mois, Annee, [Date], CpCheptel, Cheptel," & Environment.NewLine &
"     [MA_LA_0_3], [MA_VI_0_3], [MA_MI_0_3], [MA_LA_3_6], [MA_VI_3_6], [MA_MI_3_6]," & Environment.NewLine &
"     [MA_LA_6_12], [MA_VI_6_12], [MA_MI_6_12], [MA_LA_12_18], [MA_VI_12_18], [MA_MI_12_18]," & Environment.NewLine &
"     [MA_LA_18_24], [MA_VI_18_24], [MA_MI_18_24], [MA_LA_24], [MA_VI_24], [MA_MI_24]," & Environment.NewLine &
"     [GE_LA_0_3], [GE_VI_0_3], [GE_MI_0_3], [GE_LA_3_6], [GE_VI_3_6], [GE_MI_3_6]," & Environment.NewLine &
"     [GE_LA_6_12], [GE_VI_6_12], [GE_MI_6_12], [GE_LA_12_18], [GE_VI_12_18], [GE_MI_12_18]," & Environment.NewLine &
"     [GE_LA_18_24], [GE_VI_18_24], [GE_MI_18_24], [GE_LA_24], [GE_VI_24], [GE_MI_24]," & Environment.NewLine &
"     [VACHES_LA], [VACHES_VI], [VACHES_MI]," & Environment.NewLine &
"     [GE_LA_TOT], [MA_LA_TOT], [GE_VI_TOT], [MA_VI_TOT], [GE_MI_TOT], [MA_MI_TOT]," & Environment.NewLine &
"     [GE_TOTAL], [VA_TOTAL], [MA_TOTAL], [TOTAL_LA], [TOTAL_VI], [TOTAL_MI], [TOTAL])" & Environment.NewLine &
"   SELECT DAY(@DtRech), MONTH(@DtRech), YEAR(@DtRech), @DtRech, mv.CpCheptel, mv.Cheptel," & Environment.NewLine &
"          0, 0, 0, 0, 0, 0," & Environment.NewLine &
"          0, 0, 0, 0, 0, 0," & Environment.NewLine &
"          0, 0, 0, 0, 0, 0," & Environment.NewLine &
"          0, 0, 0, 0, 0, 0," & Environment.NewLine &
"          0, 0, 0, 0, 0, 0," & Environment.NewLine &
"          0, 0, 0, 0, 0, 0," & Environment.NewLine &
"          0, 0, 0," & Environment.NewLine &
"          0, 0, 0, 0, 0, 0," & Environment.NewLine &
"          0, 0, 0, 0, 0, 0, Count(mv.Bovin) AS [TOTAL]" & Environment.NewLine &
"   FROM belterex.MVT mv" & Environment.NewLine &
"   WHERE ((mv.TDentree<=@DtRech) AND (mv.TDsortie IS NULL OR mv.TDsortie>@DtRech))" & Environment.NewLine &
"   GROUP BY mv.CpCheptel, mv.Cheptel;" & Environment.NewLine &
Environment.NewLine &
"   -- MALES" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_LA_0_3', @TypeProd='1', @Sexe='1', @EstVache='0', @AgeMin='0', @AgeMax='3', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_VI_0_3', @TypeProd='2', @Sexe='1', @EstVache='0', @AgeMin='0', @AgeMax='3', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_MI_0_3', @TypeProd='3', @Sexe='1', @EstVache='0', @AgeMin='0', @AgeMax='3', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_LA_3_6', @TypeProd='1', @Sexe='1', @EstVache='0', @AgeMin='3', @AgeMax='6', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_VI_3_6', @TypeProd='2', @Sexe='1', @EstVache='0', @AgeMin='3', @AgeMax='6', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_MI_3_6', @TypeProd='3', @Sexe='1', @EstVache='0', @AgeMin='3', @AgeMax='6', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_LA_6_12', @TypeProd='1', @Sexe='1', @EstVache='0', @AgeMin='6', @AgeMax='12', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_VI_6_12', @TypeProd='2', @Sexe='1', @EstVache='0', @AgeMin='6', @AgeMax='12', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_MI_6_12', @TypeProd='3', @Sexe='1', @EstVache='0', @AgeMin='6', @AgeMax='12', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_LA_12_18', @TypeProd='1', @Sexe='1', @EstVache='0', @AgeMin='12', @AgeMax='18', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_VI_12_18', @TypeProd='2', @Sexe='1', @EstVache='0', @AgeMin='12', @AgeMax='18', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_MI_12_18', @TypeProd='3', @Sexe='1', @EstVache='0', @AgeMin='12', @AgeMax='18', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_LA_18_24', @TypeProd='1', @Sexe='1', @EstVache='0', @AgeMin='18', @AgeMax='24', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_VI_18_24', @TypeProd='2', @Sexe='1', @EstVache='0', @AgeMin='18', @AgeMax='24', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_MI_18_24', @TypeProd='3', @Sexe='1', @EstVache='0', @AgeMin='18', @AgeMax='24', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_LA_24', @TypeProd='1', @Sexe='1', @EstVache='0', @AgeMin='24', @AgeMax='999', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_VI_24', @TypeProd='2', @Sexe='1', @EstVache='0', @AgeMin='24', @AgeMax='999', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='MA_MI_24', @TypeProd='3', @Sexe='1', @EstVache='0', @AgeMin='24', @AgeMax='999', @DtTraitement=@DtRech;" & Environment.NewLine &
Environment.NewLine &
"   -- GENISSES" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_LA_0_3', @TypeProd='1', @Sexe='2', @EstVache='0', @AgeMin='0', @AgeMax='3', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_VI_0_3', @TypeProd='2', @Sexe='2', @EstVache='0', @AgeMin='0', @AgeMax='3', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_MI_0_3', @TypeProd='3', @Sexe='2', @EstVache='0', @AgeMin='0', @AgeMax='3', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_LA_3_6', @TypeProd='1', @Sexe='2', @EstVache='0', @AgeMin='3', @AgeMax='6', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_VI_3_6', @TypeProd='2', @Sexe='2', @EstVache='0', @AgeMin='3', @AgeMax='6', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_MI_3_6', @TypeProd='3', @Sexe='2', @EstVache='0', @AgeMin='3', @AgeMax='6', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_LA_6_12', @TypeProd='1', @Sexe='2', @EstVache='0', @AgeMin='6', @AgeMax='12', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_VI_6_12', @TypeProd='2', @Sexe='2', @EstVache='0', @AgeMin='6', @AgeMax='12', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_MI_6_12', @TypeProd='3', @Sexe='2', @EstVache='0', @AgeMin='6', @AgeMax='12', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_LA_12_18', @TypeProd='1', @Sexe='2', @EstVache='0', @AgeMin='12', @AgeMax='18', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_VI_12_18', @TypeProd='2', @Sexe='2', @EstVache='0', @AgeMin='12', @AgeMax='18', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_MI_12_18', @TypeProd='3', @Sexe='2', @EstVache='0', @AgeMin='12', @AgeMax='18', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_LA_18_24', @TypeProd='1', @Sexe='2', @EstVache='0', @AgeMin='18', @AgeMax='24', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_VI_18_24', @TypeProd='2', @Sexe='2', @EstVache='0', @AgeMin='18', @AgeMax='24', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_MI_18_24', @TypeProd='3', @Sexe='2', @EstVache='0', @AgeMin='18', @AgeMax='24', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_LA_24', @TypeProd='1', @Sexe='2', @EstVache='0', @AgeMin='24', @AgeMax='999', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_VI_24', @TypeProd='2', @Sexe='2', @EstVache='0', @AgeMin='24', @AgeMax='999', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='GE_MI_24', @TypeProd='3', @Sexe='2', @EstVache='0', @AgeMin='24', @AgeMax='999', @DtTraitement=@DtRech;" & Environment.NewLine &
Environment.NewLine &
"   -- VACHES" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='VACHES_LA', @TypeProd='1', @Sexe='2', @EstVache='1', @AgeMin='0', @AgeMax='999', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='VACHES_VI', @TypeProd='2', @Sexe='2', @EstVache='1', @AgeMin='0', @AgeMax='999', @DtTraitement=@DtRech;" & Environment.NewLine &
"   EXEC stats.SP_UPDATE_BOVINS_EFFECTIF_MOIS_CATEGORIE @FieldName='VACHES_MI', @TypeProd='3', @Sexe='2', @EstVache='1', @AgeMin='0', @AgeMax='999', @DtTraitement=@DtRech;" & Environment.NewLine &
Environment.NewLine &
"END")

      ' Truncates the monthly table, then calls the per-date loader for the first day of each
      ' month. It starts from the date set above and stops once that day is later than GETDATE(),
      ' so the current month's first day is included. The next date is rebuilt as text in style
      ' 102; after month 12 of year Y, @Mois becomes 13, resets to 1, and Y+1 is used. Totals run
      ' after the loop, with the six *_TOT sums first, because GE_TOTAL, MA_TOTAL and the TOTAL_*
      ' columns read them. TOTAL keeps the per-date loader's count.
      EnqueueWithInfo("CREATE PROCEDURE stats.sp_Load_BOVINS_EFFECTIF_MOIS" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
Environment.NewLine &
"  -- Paramètres" & Environment.NewLine &
"  DECLARE @Jour AS TINYINT;" & Environment.NewLine &
"  DECLARE @Mois AS TINYINT;" & Environment.NewLine &
"  DECLARE @Annee AS SMALLINT;" & Environment.NewLine &
"  DECLARE @Dt AS DATETIME;" & Environment.NewLine &
Environment.NewLine &
"  SET @Jour=1;" & Environment.NewLine &
"  SET @Mois=1;" & Environment.NewLine &
"  SET @Annee=2000;" & Environment.NewLine &
"  SET @Dt=CONVERT(DATETIME,'2000.01.01',102);" & Environment.NewLine &
Environment.NewLine &
"  -- Vidange de la table de stockage des résultats" & Environment.NewLine &
"  TRUNCATE TABLE stats.BOVINS_EFFECTIF_MOIS;" & Environment.NewLine &
Environment.NewLine &
"  -- DEBUT TRAITEMENT ----------------------" & Environment.NewLine &
"  WHILE @Dt<=GETDATE()" & Environment.NewLine &
"  BEGIN" & Environment.NewLine &
Environment.NewLine &
"    EXEC stats.SP_SUBLOAD_BOVINS_EFFECTIF_MOIS @DtRech=@Dt;" & Environment.NewLine &
Environment.NewLine &
"    SET @Mois=@Mois+1;" & Environment.NewLine &
"    IF (@Mois>12)" & Environment.NewLine &
"    BEGIN" & Environment.NewLine &
"      SET @Mois=1;" & Environment.NewLine &
"      SET @Annee=@Annee+1;" & Environment.NewLine &
"    END" & Environment.NewLine &
Environment.NewLine &
"    SET @Dt=CONVERT(DATETIME,CONVERT(VARCHAR(4),@Annee)+'.'+CONVERT(VARCHAR(2),@Mois)+'.'+CONVERT(VARCHAR(2),@Jour),102);" & Environment.NewLine &
Environment.NewLine &
"  END" & Environment.NewLine &
"  -- FIN TRAITEMENT --------------------------" & Environment.NewLine &
Environment.NewLine &
"  -- Totaux" & Environment.NewLine &
"  UPDATE stats.BOVINS_EFFECTIF_MOIS SET [GE_LA_TOT] = ([GE_LA_0_3] + [GE_LA_3_6] + [GE_LA_6_12] + [GE_LA_12_18] + [GE_LA_18_24] + [GE_LA_24]);" & Environment.NewLine &
"  UPDATE stats.BOVINS_EFFECTIF_MOIS SET [MA_LA_TOT] = ([MA_LA_0_3] + [MA_LA_3_6] + [MA_LA_6_12] + [MA_LA_12_18] + [MA_LA_18_24] + [MA_LA_24]);" & Environment.NewLine &
Environment.NewLine &
"  UPDATE stats.BOVINS_EFFECTIF_MOIS SET [GE_VI_TOT] = ([GE_VI_0_3] + [GE_VI_3_6] + [GE_VI_6_12] + [GE_VI_12_18] + [GE_VI_18_24] + [GE_VI_24]);" & Environment.NewLine &
"  UPDATE stats.BOVINS_EFFECTIF_MOIS SET [MA_VI_TOT] = ([MA_VI_0_3] + [MA_VI_3_6] + [MA_VI_6_12] + [MA_VI_12_18] + [MA_VI_18_24] + [MA_VI_24]);" & Environment.NewLine &
Environment.NewLine &
"  UPDATE stats.BOVINS_EFFECTIF_MOIS SET [GE_MI_TOT] = ([GE_MI_0_3] + [GE_MI_3_6] + [GE_MI_6_12] + [GE_MI_12_18] + [GE_MI_18_24] + [GE_MI_24]);" & Environment.NewLine &
"  UPDATE stats.BOVINS_EFFECTIF_MOIS SET [MA_MI_TOT] = ([MA_MI_0_3] + [MA_MI_3_6] + [MA_MI_6_12] + [MA_MI_12_18] + [MA_MI_18_24] + [MA_MI_24]);" & Environment.NewLine &
Environment.NewLine &
"  UPDATE stats.BOVINS_EFFECTIF_MOIS SET [GE_TOTAL] = ([GE_LA_TOT] + [GE_VI_TOT] + [GE_MI_TOT]);" & Environment.NewLine &
"  UPDATE stats.BOVINS_EFFECTIF_MOIS SET [MA_TOTAL] = ([MA_LA_TOT] + [MA_VI_TOT] + [MA_MI_TOT]);" & Environment.NewLine &
"  UPDATE stats.BOVINS_EFFECTIF_MOIS SET [VA_TOTAL] = ([VACHES_LA] + [VACHES_VI] + [VACHES_MI]);" & Environment.NewLine &
Environment.NewLine &
"  UPDATE stats.BOVINS_EFFECTIF_MOIS SET [TOTAL_LA] = ([GE_LA_TOT] + [MA_LA_TOT] + [VACHES_LA]);" & Environment.NewLine &
"  UPDATE stats.BOVINS_EFFECTIF_MOIS SET [TOTAL_VI] = ([GE_VI_TOT] + [MA_VI_TOT] + [VACHES_VI]);" & Environment.NewLine &
"  UPDATE stats.BOVINS_EFFECTIF_MOIS SET [TOTAL_MI] = ([GE_MI_TOT] + [MA_MI_TOT] + [VACHES_MI]);" & Environment.NewLine &
Environment.NewLine &
"END")

      ' Redefines the refresh procedure so that its last steps load both herd-count tables. First
      ' it stores ages in days at entry and, when TDsortie is set, at exit. Next it takes each
      ' female's first calving date as the earlier of her first calf's birth and her first
      ' DtFinGestation from FG, or whichever one exists. It copies that date to MVT.DtPremVelage
      ' by Bovin and CpBovin; MVT rows with no computed date keep their previous value. The MIN
      ' values are unaffected by the duplicate rows that joining calves with FG creates. The new
      ' loads must follow this step, because the monthly category updater reads DtPremVelage.
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPGLAF_VS_MVT" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
Environment.NewLine &
"     /* ######################################## */" & Environment.NewLine &
"     /* Age à l'entrée et à la sortie */" & Environment.NewLine &
"     SET NOCOUNT ON;" & Environment.NewLine &
Environment.NewLine &
"     UPDATE belterex.MVT" & Environment.NewLine &
"     SET belterex.MVT.AgeEntree = DATEDIFF(day,belterex.MVT.TDNais,belterex.MVT.TDentree);" & Environment.NewLine &
Environment.NewLine &
"     UPDATE belterex.MVT" & Environment.NewLine &
"     SET belterex.MVT.AgeSortie = DATEDIFF(day,belterex.MVT.TDNais,belterex.MVT.TDsortie)" & Environment.NewLine &
"     WHERE belterex.MVT.TDsortie IS NOT NULL;" & Environment.NewLine &
Environment.NewLine &
"     SET NOCOUNT OFF;" & Environment.NewLine &
Environment.NewLine &
Environment.NewLine &
"     /* ######################################## */" & Environment.NewLine &
"     /* Date de premier vêlage */" & Environment.NewLine &
"     SET NOCOUNT ON;" & Environment.NewLine &
Environment.NewLine &
"     /* Création d'une table temporaire des premiers vêlages */" & Environment.NewLine &
"     SELECT MERE.CpBovin," & Environment.NewLine &
"            MERE.NumBovin," & Environment.NewLine &
"            Min(VEAU.DtNaissance) AS Min_DANAIS," & Environment.NewLine &
"            Min(belterex.FG.DtFinGestation) AS Min_DAFIGE," & Environment.NewLine &
"            CONVERT(datetime, NULL) AS DatePremVelage" & Environment.NewLine &
"    INTO #DtPremVel" & Environment.NewLine &
"    FROM belterex.FG" & Environment.NewLine &
"    RIGHT JOIN (belterex.BOV AS MERE" & Environment.NewLine &
"    LEFT JOIN BELTEREX.BOV AS VEAU" & Environment.NewLine &
"    ON ((MERE.NumBovin = VEAU.NumMere) AND (MERE.CpBovin = VEAU.CpMere)))" & Environment.NewLine &
"    ON ((belterex.FG.NumMere = MERE.NumBovin) AND (belterex.FG.CpMere = MERE.CpBovin))" & Environment.NewLine &
"    WHERE ((MERE.Sexe='F'))" & Environment.NewLine &
"    GROUP BY MERE.NumBovin, MERE.CpBovin;" & Environment.NewLine &
Environment.NewLine &
"    /* Recherche et stockage de la date minimum de vêlage */" & Environment.NewLine &
"    UPDATE #DtPremVel" & Environment.NewLine &
"    SET DatePremVelage = min_DAFIGE" & Environment.NewLine &
"    WHERE (DATEDIFF(minute,min_DAFIGE,min_DANAIS)>=0 AND (min_DANAIS is not NULL) AND (min_DAFIGE is not NULL));" & Environment.NewLine &
Environment.NewLine &
"    UPDATE #DtPremVel" & Environment.NewLine &
"    SET DatePremVelage = min_DANAIS" & Environment.NewLine &
"    WHERE (DATEDIFF(minute,min_DAFIGE,min_DANAIS)<0 AND (min_DANAIS is not NULL) AND (min_DAFIGE is not NULL));" & Environment.NewLine &
Environment.NewLine &
"    UPDATE #DtPremVel" & Environment.NewLine &
"    SET DatePremVelage = min_DANAIS" & Environment.NewLine &
"    WHERE ((min_DANAIS is not NULL) AND (min_DAFIGE is NULL));" & Environment.NewLine &
Environment.NewLine &
"    UPDATE #DtPremVel" & Environment.NewLine &
"    SET DatePremVelage = min_DAFIGE" & Environment.NewLine &
"    WHERE ((min_DANAIS is NULL) AND (min_DAFIGE is not NULL));" & Environment.NewLine &
Environment.NewLine &
Environment.NewLine &
"    /* Suppression des lignes sans date minimum de vêlage */" & Environment.NewLine &
"    DELETE FROM #DtPremVel" & Environment.NewLine &
"    WHERE (DatePremVelage is null);" & Environment.NewLine &
Environment.NewLine &
"    /* Mise à jour de MVT.DatePremVelage */" & Environment.NewLine &
"    UPDATE belterex.MVT" & Environment.NewLine &
"    SET belterex.MVT.DtPremVelage = #DtPremVel.DatePremVelage" & Environment.NewLine &
"    FROM belterex.MVT" & Environment.NewLine &
"    INNER JOIN #DtPremVel" & Environment.NewLine &
"    ON ((belterex.MVT.Bovin = #DtPremVel.NumBovin) AND (belterex.MVT.CpBovin = #DtPremVel.CpBovin));" & Environment.NewLine &
Environment.NewLine &
"    SET NOCOUNT OFF;" & Environment.NewLine &
Environment.NewLine &
Environment.NewLine &
"    /* ######################################## */" & Environment.NewLine &
"    /* Stat Notifs */" & Environment.NewLine &
Environment.NewLine &
"    EXEC stats.sp_recalc_stat_notif_MVT;" & Environment.NewLine &
Environment.NewLine &
Environment.NewLine &
"    /* ######################################## */" & Environment.NewLine &
"    /* Stat stock N98 */" & Environment.NewLine &
Environment.NewLine &
"    EXEC stats.sp_Calcul_Etat_Stock_N98;" & Environment.NewLine &
Environment.NewLine &
Environment.NewLine &
"    /* ######################################## */" & Environment.NewLine &
"    /* Stat taureaux potentiels */" & Environment.NewLine &
Environment.NewLine &
"    EXEC stats.sp_Reload_TAUREAUX_POTENTIELS;" & Environment.NewLine &
Environment.NewLine &
Environment.NewLine &
"    /* ######################################## */" & Environment.NewLine &
"    /* Stat effectifs */" & Environment.NewLine &
Environment.NewLine &
"    EXEC stats.sp_Load_BOVINS_DETAIL_EFFECTIF;" & Environment.NewLine &
Environment.NewLine &
"    EXEC STATS.SP_LOAD_BOVINS_EFFECTIF_MOIS;" & Environment.NewLine &
Environment.NewLine &
Environment.NewLine &
Environment.NewLine &
"END")
    End Sub
  End Class
End Namespace
