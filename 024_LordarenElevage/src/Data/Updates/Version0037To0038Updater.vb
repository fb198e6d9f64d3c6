' Upgrades the database schema from version 37 to version 38 by redefining two SQL Server views
' over the INTER_SERVICES billing tables. The constructor hands the base updater a data worker, a
' checker and the source and target version numbers. FillSqlCommands then passes one ALTER VIEW
' statement per EnqueueWithInfo call, first V_FAC_TARIF and then V_FAC_ARTICLE.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

  Friend NotInheritable Class Version0037To0038Updater
    Inherits BaseSqlServerUpdater

    Public Sub New()
      ' The base class receives 37 as the starting version and 38 as the resulting one, so this
      ' updater is tied to exactly that step.
      MyBase.New(EdeDataWorker.NewInstance, _
                 New EdeDataChecker, _
                 37, _
                 38)
    End Sub

    ''' <summary>
    ''' Each view is sent as its own command because SQL Server requires ALTER VIEW to be the only
    ''' statement in its batch. Combining both strings into one command would make the server reject
    ''' it. The NewLine joins only make the stored view text readable and do not change the SQL.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' V_FAC_TARIF lists the tariff lines of organism 'GDS67' with their category, reference and
      ' VAT rate. TOP(100) PERCENT is what lets ORDER BY appear in a view definition. The inner
      ' joins drop any tariff that has no matching VAT sector, reference or category row. The two
      ' LEFT JOINs keep tariffs that have no budget or analytic account and return NULL account
      ' numbers for them.
      EnqueueWithInfo("ALTER VIEW gds.V_FAC_TARIF" & System.Environment.NewLine & _
                      "AS" & System.Environment.NewLine & _
                      "  SELECT TOP(100) PERCENT" & System.Environment.NewLine & _
                      "         c.IdCategorie," & System.Environment.NewLine & _
                      "         c.LibCategorie," & System.Environment.NewLine & _
                      "         r.IDReference," & System.Environment.NewLine & _
                      "         r.LibReference," & System.Environment.NewLine & _
                      "         bud.NumCompte AS CompteBudgetaire," & System.Environment.NewLine & _
                      "         ana.NumCompte AS CompteAnalytique," & System.Environment.NewLine & _
                      "         t.IdTarifArticle," & System.Environment.NewLine & _
                      "         t.Libelle," & System.Environment.NewLine & _
                      "         t.MontantUnitHT," & System.Environment.NewLine & _
                      "         tv.TauxTVA," & System.Environment.NewLine & _
                      "         t.DtDebValidite," & System.Environment.NewLine & _
                      "         t.DtFinValidite" & System.Environment.NewLine & _
                      "FROM INTER_SERVICES.dbo.FAC_TARIF_ARTICLE t" & System.Environment.NewLine & _
                      "INNER JOIN INTER_SERVICES.dbo.FAC_SECTEUR_TVA tv" & System.Environment.NewLine & _
                      " ON (t.CdSecteurTVA = tv.IdSecteurTVA)" & System.Environment.NewLine & _
                      "INNER JOIN INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES r" & System.Environment.NewLine & _
                      " ON (t.CdCategorie = r.CdCategorie) AND (t.CdOrganisme = r.CdOrganisme) AND (t.CdReference = r.IdReference)" & System.Environment.NewLine & _
                      "INNER JOIN INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE c" & System.Environment.NewLine & _
                      " ON (r.CdOrganisme = c.CdOrganisme) AND (r.CdCategorie = c.IdCategorie)" & System.Environment.NewLine & _
                      "LEFT JOIN INTER_SERVICES.dbo.FAC_COMPTE_BUDGETAIRE bud" & System.Environment.NewLine & _
                      " ON (t.CdCompteBudgetaire = bud.IdCompteBudgetaire)" & System.Environment.NewLine & _
                      "LEFT JOIN INTER_SERVICES.dbo.FAC_COMPTE_ANALYTIQUE ana" & System.Environment.NewLine & _
                      " ON (t.CdCompteAnalytique = ana.IdCompteAnalytique)" & System.Environment.NewLine & _
                      "WHERE t.CdOrganisme='GDS67'" & System.Environment.NewLine & _
                      "ORDER BY c.IdCategorie," & System.Environment.NewLine & _
                      "         r.IdReference," & System.Environment.NewLine & _
                      "         t.DtDebValidite;")

      ' V_FAC_ARTICLE computes the amounts of each invoice line from its tariff. TotalHT is
      ' NbElement*MontantUnitHT, TotalTVA is that amount times TauxTVA, and TotalTTC is their sum,
      ' each converted to money. For example, 3 elements at 10.00 with TauxTVA 0.2 give TotalHT
      ' 30.00, TotalTVA 6.00 and TotalTTC 36.00. The rate is therefore used directly as a
      ' fraction. Rows are filtered on the invoice's organism rather than the tariff's. An article
      ' whose tariff lacks a VAT sector, reference or category match is omitted.
      EnqueueWithInfo("ALTER VIEW gds.V_FAC_ARTICLE" & System.Environment.NewLine & _
                      "AS" & System.Environment.NewLine & _
                      "  SELECT a.CdFacture," & System.Environment.NewLine & _
                      "         a.IdArticle," & System.Environment.NewLine & _
                      "         a.NbElement," & System.Environment.NewLine & _
                      "         t.Libelle," & System.Environment.NewLine & _
                      "         t.MontantUnitHT," & System.Environment.NewLine & _
                      "         tv.TauxTVA," & System.Environment.NewLine & _
                      "         CONVERT(money,(a.NbElement*t.MontantUnitHT)) AS TotalHT," & System.Environment.NewLine & _
                      "         CONVERT(money,((a.NbElement*t.MontantUnitHT)*tv.TauxTVA)) AS TotalTVA," & System.Environment.NewLine & _
                      "         CONVERT(money,((a.NbElement*t.MontantUnitHT)+((a.NbElement*t.MontantUnitHT)*tv.TauxTVA))) AS TotalTTC," & System.Environment.NewLine & _
                      "         a.Observations," & System.Environment.NewLine & _
                      "         t.IdTarifArticle," & System.Environment.NewLine & _
                      "         r.IdReference," & System.Environment.NewLine & _
                      "         r.LibReference," & System.Environment.NewLine & _
                      "         c.IdCategorie," & System.Environment.NewLine & _
                      "         c.LibCategorie" & System.Environment.NewLine & _
                      "  FROM INTER_SERVICES.dbo.FAC_FACTURE f" & System.Environment.NewLine & _
                      "  INNER JOIN INTER_SERVICES.dbo.FAC_ARTICLE a" & System.Environment.NewLine & _
                      "  ON (f.IDFacture = a.CdFacture)" & System.Environment.NewLine & _
                      "  INNER JOIN INTER_SERVICES.dbo.FAC_TARIF_ARTICLE t" & System.Environment.NewLine & _
                      "  ON (a.CdTarifArticle = t.IdTarifArticle)" & System.Environment.NewLine & _
                      "  INNER JOIN INTER_SERVICES.dbo.FAC_SECTEUR_TVA tv" & System.Environment.NewLine & _
                      "  ON (t.CdSecteurTVA = tv.IdSecteurTVA)" & System.Environment.NewLine & _
                      "  INNER JOIN INTER_SERVICES.dbo.FAC_REFERENCE_ARTICLES r" & System.Environment.NewLine & _
                      "  ON (t.CdCategorie = r.CdCategorie) AND (t.CdOrganisme = r.CdOrganisme) AND (t.CdReference = r.IdReference)" & System.Environment.NewLine & _
                      "  INNER JOIN INTER_SERVICES.dbo.FAC_CATEGORIE_ARTICLE c" & System.Environment.NewLine & _
                      "  ON (r.CdOrganisme = c.CdOrganisme) AND (r.CdCategorie = c.IdCategorie)" & System.Environment.NewLine & _
                      "  WHERE f.CdOrganisme='GDS67';")
    End Sub

  End Class

End Namespace
