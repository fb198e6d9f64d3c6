' Redefines five reporting views in the gds schema that read billing data from the INTER_SERVICES
' database and keep only rows for the two organisation codes named in each WHERE clause.
' FillSqlCommands queues one ALTER VIEW per view, so each view must already exist. The views they
' build on, such as gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalTTC, are not changed here.
' V_FAC_COTISATION and V_FAC_BORDEREAU read those repartition views, V_FAC_ARTICLE and V_FAC_TARIF
' compute or list tariff amounts, and V_LIAISON_FACTURE_BORDEREAU links invoices to bordereau rows
' through payments. The constructor passes the 96 to 97 version pair to the base updater.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Friend and NotInheritable, so it can only be created inside this assembly and cannot be
    ''' subclassed. It inherits all execution from BaseSqlServerUpdater and adds only its
    ''' constructor arguments and the statements queued in FillSqlCommands. Unlike the column and
    ''' table steps on either side, it changes no table or stored row: every statement is an ALTER
    ''' VIEW, which replaces a definition in place.
    ''' </summary>
    Friend NotInheritable Class Version0096To0097Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"

        ''' <summary>
        ''' Parameterless like the other steps. A fresh BelterexDataChecker is created for each
        ''' instance.
        ''' </summary>
        Public Sub New()

            ' The pair 96 and 97 continues from the 95-to-96 step and leads into the 97-to-98
            ' step.
            MyBase.New(BelterexDataWorker.NewInstance(), _
                       New BelterexDataChecker(), _
                       96, _
                       97)

        End Sub

#End Region

#Region "Overrides"

        ''' <summary>
        ''' None of the five views reads another view altered in this step, so their order here
        ''' carries no dependency. Each view does read objects outside this step: INTER_SERVICES
        ''' tables and views and, for two of them, the gds repartition views. All of these must
        ''' exist when the ALTER runs, or SQL Server rejects the definition.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Gives one row per invoice with its repartition totals. The four INNER JOINs on
            ' IdFacture drop any invoice missing from the NB, TotalHT, TotalTVA or TotalTTC
            ' repartition view. Each part appears four times, suffixed _NB, _HT, _TVA and _TTC,
            ' one from each of those views. The LEFT JOINs to payment and bordereau keep unpaid
            ' invoices, with NULL AnneeComptable and NumeroBordereau. An invoice with two payment
            ' rows appears twice, once per bordereau reached. Exercice is exposed under the name
            ' AnneeTitre.
            MyBase.EnqueueWithInfo("ALTER VIEW gds.V_FAC_COTISATION" & Environment.NewLine & _
                                      "AS" & Environment.NewLine & _
                                      "  SELECT f.IdFacture," & Environment.NewLine & _
                                      "         f.TypeTiers," & Environment.NewLine & _
                                      "         f.NumeroTiers," & Environment.NewLine & _
                                      "         f.TypeFacture," & Environment.NewLine & _
                                      "         f.Annee," & Environment.NewLine & _
                                      "         f.NumOrdre," & Environment.NewLine & _
                                      "         f.Destinataire1," & Environment.NewLine & _
                                      "         f.Destinataire2," & Environment.NewLine & _
                                      "         f.ComplAdresse," & Environment.NewLine & _
                                      "         f.AdresseVoie," & Environment.NewLine & _
                                      "         f.DistribSpeciale," & Environment.NewLine & _
                                      "         f.CPostal," & Environment.NewLine & _
                                      "         f.Commune," & Environment.NewLine & _
                                      "         f.Pays," & Environment.NewLine & _
                                      "         f.CdOrganisme," & Environment.NewLine & _
                                      "         f.DtCreation," & Environment.NewLine & _
                                      "         f.UserCreation," & Environment.NewLine & _
                                      "         f.OrigineCreation," & Environment.NewLine & _
                                      "         f.DtMiseEnFact," & Environment.NewLine & _
                                      "         f.CdDemandeFact," & Environment.NewLine & _
                                      "         f.DtLimitePaiement," & Environment.NewLine & _
                                      "         f.DtTitre," & Environment.NewLine & _
                                      "         f.NumTitre," & Environment.NewLine & _
                                      "         f.Exercice AS AnneeTitre," & Environment.NewLine & _
                                      "         f.Annule," & Environment.NewLine & _
                                      "         f.Statut," & Environment.NewLine & _
                                      "         f.DtAnnulation," & Environment.NewLine & _
                                      "         f.MotifAnnulation," & Environment.NewLine & _
                                      "         f.UserAnnulation," & Environment.NewLine & _
                                      "         f.Observations," & Environment.NewLine & _
                                      "         f.SectCL," & Environment.NewLine & _
                                      "         f.MoisCL," & Environment.NewLine & _
                                      "         f.CdCommande," & Environment.NewLine & _
                                      "         f.CdComplCotisation," & Environment.NewLine & _
                                      "         f.CdPrestation," & Environment.NewLine & _
                                      "         f.CdLotPaiements," & Environment.NewLine & _
                                      "         f.OrdreLotPaiements," & Environment.NewLine & _
                                      "         f.CodePrestation," & Environment.NewLine & _
                                      "         f.CategoriePrestation," & Environment.NewLine & _
                                      "         f.LibPrestation," & Environment.NewLine & _
                                      "         f.LibTypeFacture," & Environment.NewLine & _
                                      "         f.LibOrigineCreation," & Environment.NewLine & _
                                      "         f.LibStatutLong," & Environment.NewLine & _
                                      "         f.LibStatutCourt," & Environment.NewLine & _
                                      "         f.LibOrganismeNomCourt," & Environment.NewLine & _
                                      "         f.LibOrganismeNomLong," & Environment.NewLine & _
                                      "         f.NbArticles," & Environment.NewLine & _
                                      "         f.BrutHT," & Environment.NewLine & _
                                      "         f.BrutTVA," & Environment.NewLine & _
                                      "         f.BrutTTC," & Environment.NewLine & _
                                      "         f.RemiseHT," & Environment.NewLine & _
                                      "         f.RemiseTVA," & Environment.NewLine & _
                                      "         f.RemiseTTC," & Environment.NewLine & _
                                      "         f.NetHT," & Environment.NewLine & _
                                      "         f.NetTVA," & Environment.NewLine & _
                                      "         f.NetTTC," & Environment.NewLine & _
                                      "         f.NbPaiements," & Environment.NewLine & _
                                      "         f.DerniereDatePaiement," & Environment.NewLine & _
                                      "         f.TotalPaye," & Environment.NewLine & _
                                      "         f.ResteAPayer," & Environment.NewLine & _
                                      "         rTotNB.TarifGlobal_NB," & Environment.NewLine & _
                                      "         rTotHT.TarifGlobal_HT," & Environment.NewLine & _
                                      "         rTotTVA.TarifGlobal_TVA," & Environment.NewLine & _
                                      "         rTotTTC.TarifGlobal_TTC," & Environment.NewLine & _
                                      "         rTotNB.PartASDA_NB," & Environment.NewLine & _
                                      "         rTotHT.PartASDA_HT," & Environment.NewLine & _
                                      "         rTotTVA.PartASDA_TVA," & Environment.NewLine & _
                                      "         rTotTTC.PartASDA_TTC," & Environment.NewLine & _
                                      "         rTotNB.PartGDS_NB," & Environment.NewLine & _
                                      "         rTotHT.PartGDS_HT," & Environment.NewLine & _
                                      "         rTotTVA.PartGDS_TVA," & Environment.NewLine & _
                                      "         rTotTTC.PartGDS_TTC," & Environment.NewLine & _
                                      "         rTotNB.PartFDSEA_NB," & Environment.NewLine & _
                                      "         rTotHT.PartFDSEA_HT," & Environment.NewLine & _
                                      "         rTotTVA.PartFDSEA_TVA," & Environment.NewLine & _
                                      "         rTotTTC.PartFDSEA_TTC," & Environment.NewLine & _
                                      "         rTotNB.PartCaisseSolidarite_NB," & Environment.NewLine & _
                                      "         rTotHT.PartCaisseSolidarite_HT," & Environment.NewLine & _
                                      "         rTotTVA.PartCaisseSolidarite_TVA," & Environment.NewLine & _
                                      "         rTotTTC.PartCaisseSolidarite_TTC," & Environment.NewLine & _
                                      "         rTotNB.ForfaitElevage_NB," & Environment.NewLine & _
                                      "         rTotHT.ForfaitElevage_HT," & Environment.NewLine & _
                                      "         rTotTVA.ForfaitElevage_TVA," & Environment.NewLine & _
                                      "         rTotTTC.ForfaitElevage_TTC," & Environment.NewLine & _
                                      "         rTotNB.PartEDE_NB," & Environment.NewLine & _
                                      "         rTotHT.PartEDE_HT," & Environment.NewLine & _
                                      "         rTotTVA.PartEDE_TVA," & Environment.NewLine & _
                                      "         rTotTTC.PartEDE_TTC," & Environment.NewLine & _
                                      "         rTotNB.RemiseCotForfaitaire_NB," & Environment.NewLine & _
                                      "         rTotHT.RemiseCotForfaitaire_HT," & Environment.NewLine & _
                                      "         rTotTVA.RemiseCotForfaitaire_TVA," & Environment.NewLine & _
                                      "         rTotTTC.RemiseCotForfaitaire_TTC," & Environment.NewLine & _
                                      "         rTotNB.PartFMS_NB," & Environment.NewLine & _
                                      "         rTotHT.PartFMS_HT," & Environment.NewLine & _
                                      "         rTotTVA.PartFMS_TVA," & Environment.NewLine & _
                                      "         rTotTTC.PartFMS_TTC," & Environment.NewLine & _
                                      "         rTotNB.PartCSSA_NB," & Environment.NewLine & _
                                      "         rTotHT.PartCSSA_HT," & Environment.NewLine & _
                                      "         rTotTVA.PartCSSA_TVA," & Environment.NewLine & _
                                      "         rTotTTC.PartCSSA_TTC," & Environment.NewLine & _
                                      "         rTotNB.PartFNB_NB," & Environment.NewLine & _
                                      "         rTotHT.PartFNB_HT," & Environment.NewLine & _
                                      "         rTotTVA.PartFNB_TVA," & Environment.NewLine & _
                                      "         rTotTTC.PartFNB_TTC," & Environment.NewLine & _
                                      "         bo.AnneeCompta AS AnneeComptable," & Environment.NewLine & _
                                      "         bo.NumOrdre AS NumeroBordereau" & Environment.NewLine & _
                                      "FROM INTER_SERVICES.dbo.V_FAC_FACTURE f" & Environment.NewLine & _
                                      "INNER JOIN gds.V_FAC_REPARTITION_ARTICLES_COTIS_NB rTotNB" & Environment.NewLine & _
                                      "ON f.IdFacture = rTotNB.CdFacture" & Environment.NewLine & _
                                      "INNER JOIN gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalHT rTotHT" & Environment.NewLine & _
                                      "ON f.IdFacture = rTotHT.CdFacture" & Environment.NewLine & _
                                      "INNER JOIN gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalTVA rTotTVA" & Environment.NewLine & _
                                      "ON f.IdFacture = rTotTVA.CdFacture" & Environment.NewLine & _
                                      "INNER JOIN gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalTTC rTotTTC" & Environment.NewLine & _
                                      "ON f.IdFacture = rTotTTC.CdFacture" & Environment.NewLine & _
                                      "LEFT JOIN INTER_SERVICES.dbo.FAC_PAIEMENT pa" & Environment.NewLine & _
                                      "ON f.IdFacture = pa.CdFacture" & Environment.NewLine & _
                                      "LEFT JOIN INTER_SERVICES.dbo.FAC_BORDEREAU bo" & Environment.NewLine & _
                                      "ON pa.CdBordereau = bo.IdBordereau" & Environment.NewLine & _
                                      "WHERE ((f.CdOrganisme='GDS67') OR (f.CdOrganisme='GDSAL'));")

            ' Gives one row per invoice article, with amounts computed from the tariff line.
            ' TotalHT is NbElement times MontantUnitHT, TotalTVA multiplies that by TauxTVA, and
            ' TotalTTC adds the two, each converted to money. For example, 3 elements at 10.00
            ' with TauxTVA 0.2 give 30.00, 6.00 and 36.00, so TauxTVA is used as a fraction, not a
            ' percentage. All joins are INNER, so an article whose tariff, VAT sector, reference
            ' or category row is missing is left out.
            MyBase.EnqueueWithInfo("ALTER VIEW gds.V_FAC_ARTICLE" & Environment.NewLine & _
                                      "AS" & Environment.NewLine & _
                                      "  SELECT a.CdFacture," & Environment.NewLine & _
                                      "         a.IdArticle," & Environment.NewLine & _
                                      "         a.NbElement," & Environment.NewLine & _
                                      "         t.Libelle," & Environment.NewLine & _
                                      "         t.MontantUnitHT," & Environment.NewLine & _
                                      "         tv.TauxTVA," & Environment.NewLine & _
                                      "         CONVERT(money,(a.NbElement*t.MontantUnitHT)) AS TotalHT," & Environment.NewLine & _
                                      "         CONVERT(money,((a.NbElement*t.MontantUnitHT)*tv.TauxTVA)) AS TotalTVA," & Environment.NewLine & _
                                      "         CONVERT(money,((a.NbElement*t.MontantUnitHT)+((a.NbElement*t.MontantUnitHT)*tv.TauxTVA))) AS TotalTTC," & Environment.NewLine & _
                                      "         a.Observations," & Environment.NewLine & _
                                      "         t.IdTarifArticle," & Environment.NewLine & _
                                      "         r.IdReference," & Environment.NewLine & _
                                      "         r.LibReference," & Environment.NewLine & _
                                      "         c.IdCategorie," & Environment.NewLine & _
                                      "         c.LibCategorie" & Environment.NewLine & _
                                      "  FROM INTER_SERVICES.dbo.FAC_FACTURE f" & Environment.NewLine & _
                                      "  INNER JOIN INTER_SERVICES.dbo.FAC_ARTICLE a" & Environment.NewLine & _
                                      "  ON (f.IDFacture = a.CdFacture)" & Environment.NewLine & _
                                      "  INNER JOIN INTER_SERVICES.dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine & _
                                      "  ON (a.CdTarifArticle = t.IdTarifArticle)" & Environment.NewLine & _
                                      "  INNER JOIN INTER_SERVICES.dbo.FAC_SECTEUR_TVA tv" & Environment.NewLine & _
                                      "  ON (t.CdSecteurTVA = tv.IdSecteurTVA)" & Environment.NewLine & _
                                      "  INNER JOIN INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES r" & Environment.NewLine & _
                                      "  ON (t.CdCategorie = r.CdCategorie) AND (t.CdOrganisme = r.CdOrganisme) AND (t.CdReference = r.IdReference)" & Environment.NewLine & _
                                      "  INNER JOIN INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE c" & Environment.NewLine & _
                                      "  ON (r.CdOrganisme = c.CdOrganisme) AND (r.CdCategorie = c.IdCategorie)" & Environment.NewLine & _
                                      "  WHERE ((f.CdOrganisme='GDS67') OR (f.CdOrganisme='GDSAL'));")

            ' Lists each bordereau with the TTC repartition of the invoices paid through it. The
            ' subquery sums the _TTC parts per CdBordereau, matching each payment to its invoice's
            ' repartition row. The INNER JOIN then drops any bordereau without such a payment. The
            ' Total columns come from repartition rows, while MontantTotal comes straight from the
            ' INTER_SERVICES bordereau view. TOP(1000000) is what lets SQL Server accept the ORDER
            ' BY on accounting year and order number inside a view, and it also limits the view to
            ' that many rows.
            MyBase.EnqueueWithInfo("ALTER VIEW gds.V_FAC_BORDEREAU" & Environment.NewLine & _
                                      "AS" & Environment.NewLine & _
                                      "  SELECT TOP(1000000)" & Environment.NewLine & _
                                      "         bord.IDBordereau," & Environment.NewLine & _
                                      "         bord.CdCampagne AS AnneeCampagne," & Environment.NewLine & _
                                      "         bord.AnneeCompta," & Environment.NewLine & _
                                      "         bord.NumOrdre," & Environment.NewLine & _
                                      "         bord.TypeBordereau," & Environment.NewLine & _
                                      "         bord.LibTypeBordereau," & Environment.NewLine & _
                                      "         bord.DtEmission," & Environment.NewLine & _
                                      "         bord.DtValidation," & Environment.NewLine & _
                                      "         bord.IdTypeCotisation," & Environment.NewLine & _
                                      "         bord.Libelle," & Environment.NewLine & _
                                      "         bord.MontantTotal," & Environment.NewLine & _
                                      "         bord.NbPaiements," & Environment.NewLine & _
                                      "         RepartitionTotal.TotalTarifGlobal," & Environment.NewLine & _
                                      "         RepartitionTotal.TotalPartGDS," & Environment.NewLine & _
                                      "         RepartitionTotal.TotalPartASDA," & Environment.NewLine & _
                                      "         RepartitionTotal.TotalPartFDSEA," & Environment.NewLine & _
                                      "         RepartitionTotal.TotalPartEDE," & Environment.NewLine & _
                                      "         RepartitionTotal.TotalPartCaisseSolidarite," & Environment.NewLine & _
                                      "         RepartitionTotal.TotalRemiseCotForfaitaire," & Environment.NewLine & _
                                      "         RepartitionTotal.TotalForfaitElevage," & Environment.NewLine & _
                                      "         RepartitionTotal.TotalFMS," & Environment.NewLine & _
                                      "         RepartitionTotal.TotalCSSA," & Environment.NewLine & _
                                      "         RepartitionTotal.TotalFNB" & Environment.NewLine & _
                                      "  FROM INTER_SERVICES.dbo.V_FAC_BORDEREAU bord" & Environment.NewLine & _
                                      "  INNER JOIN" & Environment.NewLine & _
                                      "  (SELECT paiement.CdBordereau," & Environment.NewLine & _
                                      "          Sum(rep.TarifGlobal_TTC) AS TotalTarifGlobal," & Environment.NewLine & _
                                      "          Sum(rep.PartGDS_TTC) AS TotalPartGDS," & Environment.NewLine & _
                                      "          Sum(rep.PartASDA_TTC) AS TotalPartASDA," & Environment.NewLine & _
                                      "          Sum(rep.PartFDSEA_TTC) AS TotalPartFDSEA," & Environment.NewLine & _
                                      "          Sum(rep.PartEDE_TTC) AS TotalPartEDE," & Environment.NewLine & _
                                      "          Sum(rep.PartCaisseSolidarite_TTC) AS TotalPartCaisseSolidarite," & Environment.NewLine & _
                                      "          Sum(rep.RemiseCotForfaitaire_TTC) AS TotalRemiseCotForfaitaire," & Environment.NewLine & _
                                      "          Sum(rep.ForfaitElevage_TTC) AS TotalForfaitElevage," & Environment.NewLine & _
                                      "          Sum(rep.PartFMS_TTC) AS TotalFMS," & Environment.NewLine & _
                                      "          Sum(rep.PartCSSA_TTC) AS TotalCSSA," & Environment.NewLine & _
                                      "          Sum(rep.PartFNB_TTC) AS TotalFNB" & Environment.NewLine & _
                                      "   FROM INTER_SERVICES.dbo.FAC_PAIEMENT paiement" & Environment.NewLine & _
                                      "   INNER JOIN gds.V_FAC_REPARTITION_ARTICLES_COTIS_TotalTTC rep" & Environment.NewLine & _
                                      "   ON paiement.CdFacture = rep.CdFacture" & Environment.NewLine & _
                                      "   GROUP BY paiement.CdBordereau" & Environment.NewLine & _
                                      "  ) AS RepartitionTotal" & Environment.NewLine & _
                                      "  ON bord.IDBordereau = RepartitionTotal.CdBordereau" & Environment.NewLine & _
                                      "  WHERE ((bord.CdOrganisme='GDS67') OR (bord.CdOrganisme='GDSAL'))" & Environment.NewLine & _
                                      "  ORDER BY bord.AnneeCompta," & Environment.NewLine & _
                                      "           bord.NumOrdre;")

            ' Lists each tariff line with its VAT rate, reference, category and account numbers.
            ' VAT, reference and category are INNER JOINs, so a tariff lacking any of them is
            ' absent. The budget and analytic accounts are LEFT JOINs, so each returns NULL when
            ' the tariff has no matching account row. Both account numbers come from NumCompte and
            ' are renamed CompteBudgetaire and CompteAnalytique. TOP(100) PERCENT keeps every row
            ' and lets the view carry its ORDER BY. The organisation filter applies to the
            ' tariff's own CdOrganisme.
            MyBase.EnqueueWithInfo("ALTER VIEW gds.V_FAC_TARIF" & Environment.NewLine & _
                                      "AS" & Environment.NewLine & _
                                      "  SELECT TOP(100) PERCENT" & Environment.NewLine & _
                                      "         c.IdCategorie," & Environment.NewLine & _
                                      "         c.LibCategorie," & Environment.NewLine & _
                                      "         r.IDReference," & Environment.NewLine & _
                                      "         r.LibReference," & Environment.NewLine & _
                                      "         bud.NumCompte AS CompteBudgetaire," & Environment.NewLine & _
                                      "         ana.NumCompte AS CompteAnalytique," & Environment.NewLine & _
                                      "         t.IdTarifArticle," & Environment.NewLine & _
                                      "         t.Libelle," & Environment.NewLine & _
                                      "         t.MontantUnitHT," & Environment.NewLine & _
                                      "         tv.TauxTVA," & Environment.NewLine & _
                                      "         t.DtDebValidite," & Environment.NewLine & _
                                      "         t.DtFinValidite" & Environment.NewLine & _
                                      "FROM INTER_SERVICES.dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine & _
                                      "INNER JOIN INTER_SERVICES.dbo.FAC_SECTEUR_TVA tv" & Environment.NewLine & _
                                      " ON (t.CdSecteurTVA = tv.IdSecteurTVA)" & Environment.NewLine & _
                                      "INNER JOIN INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES r" & Environment.NewLine & _
                                      " ON (t.CdCategorie = r.CdCategorie) AND (t.CdOrganisme = r.CdOrganisme) AND (t.CdReference = r.IdReference)" & Environment.NewLine & _
                                      "INNER JOIN INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE c" & Environment.NewLine & _
                                      " ON (r.CdOrganisme = c.CdOrganisme) AND (r.CdCategorie = c.IdCategorie)" & Environment.NewLine & _
                                      "LEFT JOIN INTER_SERVICES.dbo.FAC_COMPTE_BUDGETAIRE bud" & Environment.NewLine & _
                                      " ON (t.CdCompteBudgetaire = bud.IdCompteBudgetaire)" & Environment.NewLine & _
                                      "LEFT JOIN INTER_SERVICES.dbo.FAC_COMPTE_ANALYTIQUE ana" & Environment.NewLine & _
                                      " ON (t.CdCompteAnalytique = ana.IdCompteAnalytique)" & Environment.NewLine & _
                                      "WHERE ((t.CdOrganisme='GDS67') OR (t.CdOrganisme='GDSAL'))" & Environment.NewLine & _
                                      "ORDER BY c.IdCategorie," & Environment.NewLine & _
                                      "         r.IdReference," & Environment.NewLine & _
                                      "         t.DtDebValidite;")

            ' Pairs each invoice with the bordereau that carries a payment for it, taken straight
            ' from FAC_PAIEMENT. The filter is on the bordereau's organisation, whereas
            ' V_FAC_COTISATION filters on the invoice's. No DISTINCT is applied, so two payments
            ' of one invoice on the same bordereau give the pair twice, and an invoice paid across
            ' two bordereau rows gives two rows. Payments whose CdBordereau matches no bordereau
            ' are dropped by the INNER JOIN.
            MyBase.EnqueueWithInfo("ALTER VIEW gds.V_LIAISON_FACTURE_BORDEREAU" & Environment.NewLine & _
                                      "AS" & Environment.NewLine & _
                                      "  SELECT p.CdFacture," & Environment.NewLine & _
                                      "         p.CdBordereau" & Environment.NewLine & _
                                      "  FROM INTER_SERVICES.dbo.FAC_PAIEMENT p" & Environment.NewLine & _
                                      "  INNER JOIN INTER_SERVICES.dbo.FAC_BORDEREAU b" & Environment.NewLine & _
                                      "  ON (p.CdBordereau=b.IdBordereau)" & Environment.NewLine & _
                                      "  WHERE ((b.CdOrganisme='GDS67') OR (b.CdOrganisme='GDSAL'));")

        End Sub

#End Region

    End Class

End Namespace
