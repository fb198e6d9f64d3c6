' Builds the invoicing views of the database by handing one CREATE or ALTER VIEW statement at a
' time to EnqueueWithInfo, which this partial class inherits from its SQL Server updater base.
' Article lines are priced, then totalled per invoice, while payments are totalled per invoice
' separately. A balance view merges the two totals, the full invoice view adds reference labels to
' that balance, and the to-be-invoiced view filters the full invoice view. The EDI history,
' bordereau and farm-enterprise views stand outside that chain. The only ordering rule is that
' each view is queued after every view it reads.
Imports GallaTor.Data
Imports Microsoft.Data.SqlClient

Namespace Lordaren.InterServices.Data.Updates

  Partial Friend NotInheritable Class Version0000To0001Updater
    Inherits SqlServer.BaseSqlServerUpdater

#Region "private methods"

    ''' <summary>
    ''' Each statement is passed on its own because SQL Server requires CREATE VIEW to be the only
    ''' statement in its batch. The order of the calls follows the dependencies between views.
    ''' V_FAC_ARTICLE comes before V_FAC_ARTICLE_TOTAL. Both totals views come before
    ''' V_FAC_FACTURE_BILAN, which comes before V_FAC_FACTURE, which comes before V_FAC_A_FACTURER.
    ''' A schema-bound view can only be created once the objects it names exist, so moving a call
    ''' ahead of a view it reads makes that CREATE fail. SCHEMABINDING also blocks later changes to
    ''' the referenced columns while these views exist.
    ''' </summary>
    Private Sub CreationVues()

      ' Produces one row per follow-up row, because the inner join drops history entries that have
      ' no FAC_EDI_HISTO_SUIVI row and repeats an entry once for each of its follow-ups.
      ' LblRelance gives 'Initial' for Rang 0 and 'Relance n°2' for Rang 2. LblSuivi checks three
      ' things in turn. SuiviReponse 0 gives '[Non suivi]'. Otherwise a NULL CdReponse gives
      ' 'Attente de réponse'. Otherwise 'OK' gives 'Répondu le 05/03/2024', and any other code
      ' gives 'Relancé le …'. Style 103 formats the date as dd/mm/yyyy. Under default NULL
      ' concatenation, a NULL DtReponse makes those last two labels NULL.
      Me.EnqueueWithInfo(
                    "CREATE VIEW dbo.V_FAC_EDI_HISTO" & Environment.NewLine &
                    "WITH SCHEMABINDING" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "SELECT dbo.FAC_EDI_HISTO.IdEditHisto," & Environment.NewLine &
                    "       dbo.FAC_EDI_HISTO.TypeTiers," & Environment.NewLine &
                    "       dbo.FAC_EDI_HISTO.CpTiers," & Environment.NewLine &
                    "       dbo.FAC_EDI_HISTO.NumTiers," & Environment.NewLine &
                    "       dbo.FAC_EDI_HISTO.CdEdition," & Environment.NewLine &
                    "       dbo.FAC_EDI_HISTO.CdAnnee," & Environment.NewLine &
                    "       dbo.FAC_EDI_HISTO.TypeEdition," & Environment.NewLine &
                    "       dbo.FAC_EDI_HISTO.ExtLinkID," & Environment.NewLine &
                    "       dbo.FAC_EDI_HISTO.ExtLinkType," & Environment.NewLine &
                    "       (case when dbo.FAC_EDI_HISTO.TypeEdition=1 then 'Masse' else 'Ponctuelle' end) AS LblTypeEdition," & Environment.NewLine &
                    "       dbo.FAC_EDI_HISTO.CdOrganisme," & Environment.NewLine &
                    "       dbo.FAC_EDI_HISTO_SUIVI.Rang," & Environment.NewLine &
                    "       dbo.FAC_EDI_HISTO_SUIVI.DtHeEdition," & Environment.NewLine &
                    "       dbo.FAC_EDI_HISTO_SUIVI.SuiviReponse," & Environment.NewLine &
                    "       dbo.FAC_EDI_HISTO_SUIVI.CdReponse," & Environment.NewLine &
                    "       dbo.FAC_EDI_HISTO_SUIVI.DtReponse," & Environment.NewLine &
                    "       (case when dbo.FAC_EDI_HISTO_SUIVI.Rang=0 then 'Initial' else 'Relance n°'+CONVERT(varchar(4),dbo.FAC_EDI_HISTO_SUIVI.Rang,0) end) AS LblRelance," & Environment.NewLine &
                    "       (case when dbo.FAC_EDI_HISTO_SUIVI.SuiviReponse=0 then '[Non suivi]' else case when dbo.FAC_EDI_HISTO_SUIVI.CdReponse IS NULL then 'Attente de réponse' else case when dbo.FAC_EDI_HISTO_SUIVI.CdReponse='OK' then 'Répondu le '+CONVERT(char(10),dbo.FAC_EDI_HISTO_SUIVI.DtReponse,103) else 'Relancé le '+CONVERT(char(10),dbo.FAC_EDI_HISTO_SUIVI.DtReponse,103) end end end) AS LblSuivi" & Environment.NewLine &
                    "FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
                    "INNER JOIN dbo.FAC_EDI_HISTO_SUIVI" & Environment.NewLine &
                    "ON dbo.FAC_EDI_HISTO.IdEditHisto = dbo.FAC_EDI_HISTO_SUIVI.CdEditHisto")

      ' Prices each article line from its tariff. The formulas multiply by TauxTVA directly, so a
      ' rate stored as 0.2 is used as 20%. For example, NbElement 3 at MontantUnitHT 10.00 gives
      ' TotalHT 30.00, TotalTVA 6.00 and TotalTTC 36.00. TotalTTC recomputes the HT product
      ' instead of reusing a column, because a SELECT cannot refer to an alias defined in the same
      ' list. The inner join drops articles whose CdTarifArticle has no matching tariff, so such
      ' lines count toward no invoice total.
      Me.EnqueueWithInfo(
                    "CREATE VIEW dbo.V_FAC_ARTICLE" & Environment.NewLine &
                    "WITH SCHEMABINDING" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "  SELECT dbo.FAC_ARTICLE.CdFacture," & Environment.NewLine &
                    "         dbo.FAC_ARTICLE.IdArticle," & Environment.NewLine &
                    "         dbo.FAC_ARTICLE.NbElement," & Environment.NewLine &
                    "         dbo.FAC_TARIF_ARTICLE.Libelle," & Environment.NewLine &
                    "         dbo.FAC_TARIF_ARTICLE.MontantUnitHT," & Environment.NewLine &
                    "         dbo.FAC_TARIF_ARTICLE.TauxTVA," & Environment.NewLine &
                    "         CONVERT(money,(dbo.FAC_ARTICLE.NbElement*dbo.FAC_TARIF_ARTICLE.MontantUnitHT)) AS TotalHT," & Environment.NewLine &
                    "         CONVERT(money,((dbo.FAC_ARTICLE.NbElement*dbo.FAC_TARIF_ARTICLE.MontantUnitHT)*dbo.FAC_TARIF_ARTICLE.TauxTVA)) AS TotalTVA," & Environment.NewLine &
                    "         CONVERT(money,((dbo.FAC_ARTICLE.NbElement*dbo.FAC_TARIF_ARTICLE.MontantUnitHT)+((dbo.FAC_ARTICLE.NbElement*dbo.FAC_TARIF_ARTICLE.MontantUnitHT)*dbo.FAC_TARIF_ARTICLE.TauxTVA))) AS TotalTTC," & Environment.NewLine &
                    "         dbo.FAC_ARTICLE.Observations," & Environment.NewLine &
                    "         dbo.FAC_ARTICLE.LieNbBovins" & Environment.NewLine &
                    "  FROM dbo.FAC_ARTICLE" & Environment.NewLine &
                    "  INNER JOIN dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
                    "  ON dbo.FAC_ARTICLE.CdTarifArticle = dbo.FAC_TARIF_ARTICLE.IdTarifArticle;")

      ' Collapses the priced lines into one row per CdFacture. For example, two lines of 36.00 and
      ' 12.00 TTC give NbArticles 2 and FactureTTC 48.00. An invoice with no article lines has no
      ' row here at all, rather than a row of zeros. V_FAC_FACTURE_BILAN detects that case by
      ' testing NbArticles for NULL after a left join.
      Me.EnqueueWithInfo(
                    "CREATE VIEW dbo.V_FAC_ARTICLE_TOTAL" & Environment.NewLine &
                    "WITH SCHEMABINDING" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "  SELECT dbo.V_FAC_ARTICLE.CdFacture," & Environment.NewLine &
                    "         Count(dbo.V_FAC_ARTICLE.IdArticle) AS NbArticles," & Environment.NewLine &
                    "         CONVERT(money,Sum(dbo.V_FAC_ARTICLE.TotalHT)) AS FactureHT," & Environment.NewLine &
                    "         CONVERT(money,Sum(dbo.V_FAC_ARTICLE.TotalTVA)) AS FactureTVA," & Environment.NewLine &
                    "         CONVERT(money,Sum(dbo.V_FAC_ARTICLE.TotalTTC)) AS FactureTTC" & Environment.NewLine &
                    "  FROM dbo.V_FAC_ARTICLE" & Environment.NewLine &
                    "  GROUP BY dbo.V_FAC_ARTICLE.CdFacture;")


      ' Summarises payments per invoice: the latest payment date, the amount paid and the number
      ' of payments. For example, payments of 20.00 and 10.00 give TotalPaye 30.00 and NbPaiements
      ' 2. As with the article totals, an unpaid invoice has no row here. A row that exists always
      ' has NbPaiements of at least 1, so the NULL tests in V_FAC_FACTURE_BILAN detect only a
      ' missing join match.
      Me.EnqueueWithInfo(
                    "CREATE VIEW dbo.V_FAC_PAIEMENT_TOTAL" & Environment.NewLine &
                    "WITH SCHEMABINDING" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "  SELECT dbo.FAC_PAIEMENT.CdFacture," & Environment.NewLine &
                    "         Max(dbo.FAC_PAIEMENT.DtPaiement) AS DerniereDatePaiement," & Environment.NewLine &
                    "         CONVERT(money,Sum(dbo.FAC_PAIEMENT.MontantPaye)) AS TotalPaye," & Environment.NewLine &
                    "         Count(dbo.FAC_PAIEMENT.IDPaiement) AS NbPaiements" & Environment.NewLine &
                    " FROM dbo.FAC_PAIEMENT" & Environment.NewLine &
                    " GROUP BY dbo.FAC_PAIEMENT.CdFacture;")

      ' Gives exactly one balance row per FAC_FACTURE row, using four UNION branches that split
      ' invoices by whether article totals and payment totals exist. The branches cover articles
      ' and payments, articles only, neither, and payments only. They are disjoint, and each
      ' totals view holds at most one row per invoice, so no invoice is repeated or lost. The
      ' V_FAC_FACTURE inner join relies on this. With TTC 48.00 and 30.00 paid, ResteAPayer is
      ' 18.00. With no payments it is 48.00. With no articles and 30.00 paid it is -30.00. Missing
      ' counts and amounts become 0 rather than NULL, and only DerniereDatePaiement stays NULL.
      Me.EnqueueWithInfo(
                    "CREATE VIEW dbo.V_FAC_FACTURE_BILAN" & Environment.NewLine &
                    "  (CdFacture," & Environment.NewLine &
                    "   NbArticles," & Environment.NewLine &
                    "   FactureHT," & Environment.NewLine &
                    "   FactureTVA," & Environment.NewLine &
                    "   FactureTTC," & Environment.NewLine &
                    "   NbPaiements," & Environment.NewLine &
                    "   DerniereDatePaiement," & Environment.NewLine &
                    "   TotalPaye," & Environment.NewLine &
                    "   ResteAPayer)" & Environment.NewLine &
                    "WITH SCHEMABINDING" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "  (SELECT dbo.FAC_FACTURE.IDFacture," & Environment.NewLine &
                    "         dbo.V_FAC_ARTICLE_TOTAL.NbArticles," & Environment.NewLine &
                    "         dbo.V_FAC_ARTICLE_TOTAL.FactureHT," & Environment.NewLine &
                    "         dbo.V_FAC_ARTICLE_TOTAL.FactureTVA," & Environment.NewLine &
                    "         dbo.V_FAC_ARTICLE_TOTAL.FactureTTC," & Environment.NewLine &
                    "         dbo.V_FAC_PAIEMENT_TOTAL.NbPaiements," & Environment.NewLine &
                    "         dbo.V_FAC_PAIEMENT_TOTAL.DerniereDatePaiement," & Environment.NewLine &
                    "         dbo.V_FAC_PAIEMENT_TOTAL.TotalPaye," & Environment.NewLine &
                    "         CONVERT(money,(dbo.V_FAC_ARTICLE_TOTAL.FactureTTC-dbo.V_FAC_PAIEMENT_TOTAL.TotalPaye)) AS ResteAPayer" & Environment.NewLine &
                    "  FROM (dbo.FAC_FACTURE INNER JOIN dbo.V_FAC_ARTICLE_TOTAL ON dbo.FAC_FACTURE.IdFacture = dbo.V_FAC_ARTICLE_TOTAL.CdFacture) LEFT JOIN dbo.V_FAC_PAIEMENT_TOTAL ON dbo.FAC_FACTURE.IdFacture = dbo.V_FAC_PAIEMENT_TOTAL.CdFacture" & Environment.NewLine &
                    "  WHERE dbo.V_FAC_PAIEMENT_TOTAL.NbPaiements Is Not Null)" & Environment.NewLine &
                    "  UNION" & Environment.NewLine &
                    "  (SELECT dbo.FAC_FACTURE.IDFacture," & Environment.NewLine &
                    "         dbo.V_FAC_ARTICLE_TOTAL.NbArticles," & Environment.NewLine &
                    "         dbo.V_FAC_ARTICLE_TOTAL.FactureHT," & Environment.NewLine &
                    "         dbo.V_FAC_ARTICLE_TOTAL.FactureTVA," & Environment.NewLine &
                    "         dbo.V_FAC_ARTICLE_TOTAL.FactureTTC," & Environment.NewLine &
                    "         0," & Environment.NewLine &
                    "         NULL," & Environment.NewLine &
                    "         0," & Environment.NewLine &
                    "         dbo.V_FAC_ARTICLE_TOTAL.FactureTTC AS ResteAPayer" & Environment.NewLine &
                    "  FROM (dbo.FAC_FACTURE INNER JOIN dbo.V_FAC_ARTICLE_TOTAL ON dbo.FAC_FACTURE.IdFacture = dbo.V_FAC_ARTICLE_TOTAL.CdFacture) LEFT JOIN dbo.V_FAC_PAIEMENT_TOTAL ON dbo.FAC_FACTURE.IdFacture = dbo.V_FAC_PAIEMENT_TOTAL.CdFacture" & Environment.NewLine &
                    "  WHERE dbo.V_FAC_PAIEMENT_TOTAL.NbPaiements Is Null)" & Environment.NewLine &
                    "  UNION" & Environment.NewLine &
                    "  (SELECT dbo.FAC_FACTURE.IDFacture," & Environment.NewLine &
                    "         0," & Environment.NewLine &
                    "         0," & Environment.NewLine &
                    "         0," & Environment.NewLine &
                    "         0," & Environment.NewLine &
                    "         0," & Environment.NewLine &
                    "         NULL," & Environment.NewLine &
                    "         0," & Environment.NewLine &
                    "         0 AS ResteAPayer" & Environment.NewLine &
                    "  FROM (dbo.FAC_FACTURE LEFT JOIN dbo.V_FAC_ARTICLE_TOTAL ON dbo.FAC_FACTURE.IdFacture = dbo.V_FAC_ARTICLE_TOTAL.CdFacture) LEFT JOIN dbo.V_FAC_PAIEMENT_TOTAL ON dbo.FAC_FACTURE.IdFacture = dbo.V_FAC_PAIEMENT_TOTAL.CdFacture" & Environment.NewLine &
                    "  WHERE ((dbo.V_FAC_PAIEMENT_TOTAL.NbPaiements Is Null) AND (dbo.V_FAC_ARTICLE_TOTAL.NbArticles Is Null)))" & Environment.NewLine &
                    "  UNION" & Environment.NewLine &
                    "    (SELECT dbo.FAC_FACTURE.IDFacture," & Environment.NewLine &
                    "         0," & Environment.NewLine &
                    "         0," & Environment.NewLine &
                    "         0," & Environment.NewLine &
                    "         0," & Environment.NewLine &
                    "         dbo.V_FAC_PAIEMENT_TOTAL.NbPaiements," & Environment.NewLine &
                    "         dbo.V_FAC_PAIEMENT_TOTAL.DerniereDatePaiement," & Environment.NewLine &
                    "         dbo.V_FAC_PAIEMENT_TOTAL.TotalPaye," & Environment.NewLine &
                    "         CONVERT(money,(0-dbo.V_FAC_PAIEMENT_TOTAL.TotalPaye)) AS ResteAPayer" & Environment.NewLine &
                    "  FROM (dbo.FAC_FACTURE INNER JOIN dbo.V_FAC_PAIEMENT_TOTAL ON dbo.FAC_FACTURE.IdFacture = dbo.V_FAC_PAIEMENT_TOTAL.CdFacture) LEFT JOIN dbo.V_FAC_ARTICLE_TOTAL ON dbo.FAC_FACTURE.IdFacture = dbo.V_FAC_ARTICLE_TOTAL.CdFacture" & Environment.NewLine &
                    "  WHERE dbo.V_FAC_ARTICLE_TOTAL.NbArticles Is Null);")

      ' Joins each invoice with its balance, its prestation, its organisme and four REF_DIVERS
      ' labels. Each label comes from a derived table filtered on one CodeRef. Statut is looked up
      ' twice, under FASTAC for the short label and FASTAL for the long one. Every join is an
      ' inner join, so an invoice disappears from this view if any lookup has no match. That
      ' happens, for example, when no FAORIG entry exists for its OrigineCreation. An invoice also
      ' appears more than once if REF_DIVERS holds duplicate ValRef entries under one CodeRef.
      Me.EnqueueWithInfo(
                    "CREATE VIEW dbo.V_FAC_FACTURE" & Environment.NewLine &
                    "WITH SCHEMABINDING" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "  SELECT  dbo.FAC_FACTURE.IdFacture," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.TypeTiers," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.CpTiers," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.NumTiers," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.TypeFacture," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.Annee," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.NumOrdre," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.Civilite," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.Nom," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.Adresse," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.Adresse2," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.CodePostal," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.Ville," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.CdOrganisme," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.DtCreation," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.UserCreation," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.OrigineCreation," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.DtMiseEnFact," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.CdDemandeFact," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.DtLimitePaiement," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.DtTitre," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.NumTitre," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.AnneeTitre," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.Annule," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.Statut," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.DtAnnulation," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.MotifAnnulation," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.UserAnnulation," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.DtEditLivreBovin," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.Categorie," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.NbPages," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.NbBovins," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.AdhEstElevage," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.SectCL," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.NbMvtPapier," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.NbMvtElectronique," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.NbMvtIgnore," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.CdCommande," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.CdPrestation," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.CdLotPaiements," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.OrdreLotPaiements," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.MoisCL," & Environment.NewLine &
                    "         dbo.FAC_FACTURE.Observations," & Environment.NewLine &
                    "         dbo.FAC_PRESTATIONS.CodePrestation," & Environment.NewLine &
                    "         dbo.FAC_PRESTATIONS.CdCategorie AS CategoriePrestation," & Environment.NewLine &
                    "         dbo.FAC_PRESTATIONS.LibPrestation," & Environment.NewLine &
                    "         RF_FATYFA.LibRef AS LibTypeFacture," & Environment.NewLine &
                    "         RF_FAORIG.LibRef AS LibOrigineCreation," & Environment.NewLine &
                    "         RF_FASTAL.LibRef AS LibStatutLong," & Environment.NewLine &
                    "         RF_FASTAC.LibRef AS LibStatutCourt," & Environment.NewLine &
                    "         dbo.REF_ORGANISME.LibelleCourt AS LibOrganismeNomCourt," & Environment.NewLine &
                    "         dbo.REF_ORGANISME.LibelleLong AS LibOrganismeNomLong," & Environment.NewLine &
                    "         dbo.V_FAC_FACTURE_BILAN.NbArticles," & Environment.NewLine &
                    "         dbo.V_FAC_FACTURE_BILAN.FactureHT," & Environment.NewLine &
                    "         dbo.V_FAC_FACTURE_BILAN.FactureTVA," & Environment.NewLine &
                    "         dbo.V_FAC_FACTURE_BILAN.FactureTTC," & Environment.NewLine &
                    "         dbo.V_FAC_FACTURE_BILAN.NbPaiements," & Environment.NewLine &
                    "         dbo.V_FAC_FACTURE_BILAN.DerniereDatePaiement," & Environment.NewLine &
                    "         dbo.V_FAC_FACTURE_BILAN.TotalPaye," & Environment.NewLine &
                    "         dbo.V_FAC_FACTURE_BILAN.ResteAPayer" & Environment.NewLine &
                    "FROM ((((((dbo.FAC_FACTURE" & Environment.NewLine &
                    "  INNER JOIN dbo.V_FAC_FACTURE_BILAN" & Environment.NewLine &
                    "  ON dbo.FAC_FACTURE.IdFacture = dbo.V_FAC_FACTURE_BILAN.CdFacture)" & Environment.NewLine &
                    "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FATYFA') AS RF_FATYFA" & Environment.NewLine &
                    "  ON dbo.FAC_FACTURE.TypeFacture = RF_FATYFA.ValRef)" & Environment.NewLine &
                    "  INNER JOIN dbo.FAC_PRESTATIONS" & Environment.NewLine &
                    "  ON dbo.FAC_FACTURE.CdPrestation = dbo.FAC_PRESTATIONS.IdPrestation)" & Environment.NewLine &
                    "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FAORIG') AS RF_FAORIG" & Environment.NewLine &
                    "  ON dbo.FAC_FACTURE.OrigineCreation = RF_FAORIG.ValRef)" & Environment.NewLine &
                    "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAC') AS RF_FASTAC" & Environment.NewLine &
                    "  ON dbo.FAC_FACTURE.Statut = RF_FASTAC.ValRef)" & Environment.NewLine &
                    "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAL') AS RF_FASTAL" & Environment.NewLine &
                    "  ON dbo.FAC_FACTURE.Statut = RF_FASTAL.ValRef)" & Environment.NewLine &
                    "  INNER JOIN dbo.REF_ORGANISME" & Environment.NewLine &
                    "  ON dbo.FAC_FACTURE.CdOrganisme = dbo.REF_ORGANISME.IdOrganisme;")

      ' Summarises each bordereau with the sum and count of the payments attached to it through
      ' FAC_PAIEMENT.CdBordereau. The GROUP BY repeats every non-aggregated column of the SELECT
      ' list, as SQL Server requires, so any column added to the list must also be added there.
      ' For example, a bordereau carrying payments of 50.00 and 25.00 shows MontantTotal 75.00 and
      ' NbPaiements 2. Because the payment join is an inner join, a bordereau with no payments, or
      ' with a TypeBordereau missing from the FATYPA labels, has no row.
      Me.EnqueueWithInfo(
                    "CREATE VIEW dbo.V_FAC_BORDEREAU" & Environment.NewLine &
                    "WITH SCHEMABINDING" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "  SELECT dbo.FAC_BORDEREAU.IdBordereau," & Environment.NewLine &
                    "         dbo.FAC_BORDEREAU.Annee," & Environment.NewLine &
                    "         dbo.FAC_BORDEREAU.NumOrdre," & Environment.NewLine &
                    "         dbo.FAC_BORDEREAU.CdOrganisme," & Environment.NewLine &
                    "         dbo.FAC_BORDEREAU.TypeBordereau," & Environment.NewLine &
                    "         RefFATYPA.LibRef AS LibTypeBordereau," & Environment.NewLine &
                    "         dbo.FAC_BORDEREAU.DtEmission," & Environment.NewLine &
                    "         dbo.FAC_BORDEREAU.DtValidation," & Environment.NewLine &
                    "         dbo.FAC_PRESTATIONS.IdPrestation," & Environment.NewLine &
                    "         dbo.FAC_PRESTATIONS.CodePrestation," & Environment.NewLine &
                    "         dbo.FAC_PRESTATIONS.LibPrestation," & Environment.NewLine &
                    "         Sum(dbo.FAC_PAIEMENT.MontantPaye) AS MontantTotal," & Environment.NewLine &
                    "         Count(dbo.FAC_PAIEMENT.IDPaiement) AS NbPaiements" & Environment.NewLine &
                    "FROM ((dbo.FAC_BORDEREAU INNER JOIN dbo.FAC_PRESTATIONS ON dbo.FAC_BORDEREAU.CdPrestation = dbo.FAC_PRESTATIONS.IdPrestation) INNER JOIN dbo.FAC_PAIEMENT ON dbo.FAC_BORDEREAU.IdBordereau = dbo.FAC_PAIEMENT.CdBordereau)" & Environment.NewLine &
                    "INNER JOIN" & Environment.NewLine &
                    "(SELECT dbo.REF_DIVERS.ValRef, dbo.REF_DIVERS.LibRef FROM dbo.REF_DIVERS WHERE dbo.REF_DIVERS.CodeRef='FATYPA') AS RefFATYPA" & Environment.NewLine &
                    "ON dbo.FAC_BORDEREAU.TypeBordereau = RefFATYPA.ValRef" & Environment.NewLine &
                    "GROUP BY dbo.FAC_BORDEREAU.IdBordereau," & Environment.NewLine &
                    "         dbo.FAC_BORDEREAU.Annee," & Environment.NewLine &
                    "         dbo.FAC_BORDEREAU.NumOrdre," & Environment.NewLine &
                    "         dbo.FAC_BORDEREAU.CdOrganisme," & Environment.NewLine &
                    "         dbo.FAC_BORDEREAU.TypeBordereau," & Environment.NewLine &
                    "         RefFATYPA.LibRef," & Environment.NewLine &
                    "         dbo.FAC_BORDEREAU.DtEmission," & Environment.NewLine &
                    "         dbo.FAC_BORDEREAU.DtValidation," & Environment.NewLine &
                    "         dbo.FAC_PRESTATIONS.IdPrestation," & Environment.NewLine &
                    "         dbo.FAC_PRESTATIONS.CodePrestation," & Environment.NewLine &
                    "         dbo.FAC_PRESTATIONS.LibPrestation;")

      ' Lists the invoices still to be billed, each paired with every account linked to the
      ' invoice's prestation, so an invoice appears once for each matching FAC_RATT_COMPTES row.
      ' DtDebRatt and DtFinRatt are returned but not filtered. Invoices outside the COBOV category
      ' must have no DtMiseEnFact. COBOV invoices must instead have no DtTitre. Both kinds must
      ' not be of type 'R', must have no CdDemandeFact, must not be cancelled and must have
      ' NbPaiements = 0. That last test works for unpaid invoices only because the balance view
      ' reports 0 rather than NULL. A NULL CategoriePrestation matches neither branch.
      Me.EnqueueWithInfo(
                    "CREATE VIEW dbo.V_FAC_A_FACTURER" & Environment.NewLine &
                    "WITH SCHEMABINDING" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "  SELECT dbo.FAC_COMPTES.IdCompte," & Environment.NewLine &
                    "         dbo.FAC_COMPTES.NumCompte," & Environment.NewLine &
                    "         dbo.FAC_COMPTES.RefComptaAnalytique," & Environment.NewLine &
                    "         dbo.FAC_COMPTES.Libelle," & Environment.NewLine &
                    "         dbo.FAC_COMPTES.DtDebValidite," & Environment.NewLine &
                    "         dbo.FAC_COMPTES.DtFinValidite," & Environment.NewLine &
                    "         dbo.FAC_COMPTES.[Actif]," & Environment.NewLine &
                    "         dbo.FAC_COMPTES.CdOrganisme," & Environment.NewLine &
                    "         dbo.FAC_RATT_COMPTES.IdRattCompte," & Environment.NewLine &
                    "         dbo.FAC_RATT_COMPTES.CdPrestation," & Environment.NewLine &
                    "         dbo.FAC_RATT_COMPTES.DtDebRatt," & Environment.NewLine &
                    "         dbo.FAC_RATT_COMPTES.DtFinRatt," & Environment.NewLine &
                    "         dbo.V_FAC_FACTURE.Annee," & Environment.NewLine &
                    "         dbo.V_FAC_FACTURE.TypeFacture," & Environment.NewLine &
                    "         dbo.V_FAC_FACTURE.IDFacture" & Environment.NewLine &
                    "  FROM (dbo.FAC_COMPTES" & Environment.NewLine &
                    "  INNER JOIN dbo.FAC_RATT_COMPTES" & Environment.NewLine &
                    "        ON dbo.FAC_COMPTES.IdCompte = dbo.FAC_RATT_COMPTES.CdCompte)" & Environment.NewLine &
                    "  INNER JOIN dbo.V_FAC_FACTURE" & Environment.NewLine &
                    "        ON dbo.FAC_RATT_COMPTES.CdPrestation = dbo.V_FAC_FACTURE.CdPrestation" & Environment.NewLine &
                    "  WHERE ((dbo.V_FAC_FACTURE.CategoriePrestation<>'COBOV')" & Environment.NewLine &
                    "     AND (dbo.V_FAC_FACTURE.TypeFacture<>'R')" & Environment.NewLine &
                    "     AND (dbo.V_FAC_FACTURE.DtMiseEnFact Is Null)" & Environment.NewLine &
                    "     AND (dbo.V_FAC_FACTURE.CdDemandeFact Is Null)" & Environment.NewLine &
                    "     AND (dbo.V_FAC_FACTURE.Annule=0)" & Environment.NewLine &
                    "     AND (dbo.V_FAC_FACTURE.NbPaiements=0))" & Environment.NewLine &
                    "  OR ((dbo.V_FAC_FACTURE.CategoriePrestation='COBOV')" & Environment.NewLine &
                    "     AND (dbo.V_FAC_FACTURE.TypeFacture<>'R')" & Environment.NewLine &
                    "     AND (dbo.V_FAC_FACTURE.CdDemandeFact Is Null)" & Environment.NewLine &
                    "     AND (dbo.V_FAC_FACTURE.DtTitre Is Null)" & Environment.NewLine &
                    "     AND (dbo.V_FAC_FACTURE.Annule=0)" & Environment.NewLine &
                    "     AND (dbo.V_FAC_FACTURE.NbPaiements=0))")

      ' Redefines an existing view over tables of the CA67 database, so the view must already
      ' exist when this statement runs. It carries no SCHEMABINDING, since a schema-bound view
      ' cannot reference objects in another database. Each row has the constant TypeTiers 4 and
      ' PaysTiers 'N°'. NumTiers is the enterprise id as text, so Id_Entreprise 1234 gives '1234'.
      ' CategorieCheptelBovin is always NULL. The view returns one row per activity period whose
      ' site matches the enterprise's own site, so an enterprise with several such periods
      ' repeats. Site_exploitation supplies no columns and only restricts rows to enterprises
      ' whose Id_Site exists there.
      Me.EnqueueWithInfo(
                    "ALTER VIEW dbo.V_EntrepriseAgricole" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "  SELECT 4 AS TypeTiers," & Environment.NewLine &
                    "         'N°' AS PaysTiers," & Environment.NewLine &
                    "         CONVERT(varchar(8),EntrCa67.Id_Entreprise) AS NumTiers," & Environment.NewLine &
                    "         EntrCa67.Id_Entreprise AS CdBdChab67," & Environment.NewLine &
                    "         EntrCa67.Nu_Siren AS NumSiren," & Environment.NewLine &
                    "         EntrCa67.Nu_Detenteur AS Detenteur," & Environment.NewLine &
                    "         EntrCa67.Type_Entreprise," & Environment.NewLine &
                    "         EntrCa67.Denomination AS Nom," & Environment.NewLine &
                    "         EntrCa67.Denomination2," & Environment.NewLine &
                    "         EntrCa67.Denomination3," & Environment.NewLine &
                    "         EntrCa67.Raison_Sociale AS Civilite," & Environment.NewLine &
                    "         EntrCa67.Non_Visible," & Environment.NewLine &
                    "         EntrCa67.Nu_Compta AS NumCompta," & Environment.NewLine &
                    "         EntrCa67.Date_Cloture," & Environment.NewLine &
                    "         EntrCa67.Cessation," & Environment.NewLine &
                    "         EntrCa67.Id_Critere," & Environment.NewLine &
                    "         AdrCa67.Adresse_Rue AS Adresse," & Environment.NewLine &
                    "         AdrCa67.Adresse_Complement AS Adresse2," & Environment.NewLine &
                    "         AdrCa67.Adresse_Complement2," & Environment.NewLine &
                    "         AdrCa67.Code_Postal AS CPostal," & Environment.NewLine &
                    "         AdrCa67.Commune," & Environment.NewLine &
                    "         AdrCa67.Telephone AS Tel1," & Environment.NewLine &
                    "         AdrCa67.Telephone2 AS Tel2," & Environment.NewLine &
                    "         AdrCa67.Telephone3," & Environment.NewLine &
                    "         AdrCa67.Type_Telephone2," & Environment.NewLine &
                    "         AdrCa67.Type_Telephone3," & Environment.NewLine &
                    "         AdrCa67.Telecopie AS Fax," & Environment.NewLine &
                    "         AdrCa67.Courriel," & Environment.NewLine &
                    "         PeriodeSite.Debut_Activite AS DtDebutActivite," & Environment.NewLine &
                    "         PeriodeSite.Fin_Activite AS DtFinActivite," & Environment.NewLine &
                    "         NULL AS CategorieCheptelBovin" & Environment.NewLine &
                    "  FROM ((CA67.dbo.Entreprise_agricole EntrCa67" & Environment.NewLine &
                    "         INNER JOIN CA67.dbo.Adresse AdrCa67" & Environment.NewLine &
                    "         ON EntrCa67.Id_Adresse = AdrCa67.Id_Adresse)" & Environment.NewLine &
                    "        INNER JOIN CA67.dbo.Site_exploitation SiteExpl" & Environment.NewLine &
                    "        ON EntrCa67.Id_Site = SiteExpl.Id_Site)" & Environment.NewLine &
                    "  INNER JOIN CA67.dbo.Periode_activite PeriodeSite" & Environment.NewLine &
                    "  ON (EntrCa67.Id_Entreprise = PeriodeSite.Id_Entreprise)" & Environment.NewLine &
                    "      AND (SiteExpl.Id_Site = PeriodeSite.Id_Site)")

    End Sub

#End Region

  End Class

End Namespace
