' Moves the inter-services SQL Server database from schema version 122 to 123 by handing SQL
' statements, in a fixed order, to the BaseSqlServerUpdater it inherits from. The constructor
' gives the base class a data worker, a checker and the version pair, and FillSqlCommands supplies
' the statements. V_FAC_FACTURE_COTISATION is dropped before any FAC_COMPL_COTISATION column is
' altered and rebuilt only afterwards. This order matters because the view is schema-bound and
' selects those columns, so SQL Server refuses ALTER COLUMN on them while it exists. The
' FAC_TARIF_ARTICLE and FAC_MUSE_TITRE changes only tighten column definitions and do not touch
' the view.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Upgrade step from schema version 122 to 123; it is Friend and NotInheritable, so only code in
''' this assembly can create it and nothing can derive from it.
''' </summary>
Friend NotInheritable Class Version0122To0123Updater
   Inherits BaseSqlServerUpdater

   Public Sub New()
      ' The two integers give the version this step starts from and the version it produces, 122
      ' and 123. Each instance gets a worker from InterServicesDataWorker.NewInstance and its own
      ' new InterServicesDataChecker.
      MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 122, 123)
   End Sub

   ''' <summary>
   ''' Statements go to the base class in the order of the calls below, and that order carries the
   ''' dependencies. The view drop comes first, then the index drop, the column changes, the index
   ''' rebuild and the view rebuild.
   ''' </summary>
   Protected Overrides Sub FillSqlCommands()

      ' ========================================================================
      ' Modification de la table FAC_COMPL_COTISATION.
      ' ========================================================================
      Me.EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", True)
      ' SQL Server rejects ALTER COLUMN on a column that an index covers.
      ' FAC_COMPL_COTISATION_idx4 is on CdTypeCotisation, so it has to go before the next line and
      ' is rebuilt right after both alterations.
      Me.EnqueueDropIndex("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_idx4", True)
      ' Changing the column to NOT NULL fails if any existing row still holds NULL in
      ' CdTypeCotisation. Nothing in this step fills such rows first, so the data must already
      ' meet the rule.
      Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN CdTypeCotisation int NOT NULL")
      ' The same NOT NULL rule applies to AdhNotifElectronique. Any row with a NULL there makes
      ' this statement fail.
      Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AdhNotifElectronique bit NOT NULL")
      ' Rebuilds idx4 on the same single column and places it on the PRIMARY filegroup. It must
      ' run after the ALTER of CdTypeCotisation, since an index on that column would block the
      ' alteration.
      Me.EnqueueCreateIndex("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_idx4", "CdTypeCotisation", "PRIMARY")

      ' ========================================================================
      ' Modification de la vue V_FAC_FACTURE_COTISATION
      ' ========================================================================
      Dim sql As String

      ' The view joins each V_FAC_FACTURE row to its FAC_COMPL_COTISATION row, and the INNER JOIN
      ' drops invoices with no complement row. The LEFT JOIN counts poultry rows per complement,
      ' and ISNULL turns "no rows" into 0. NbMvtTotal treats NULL counts as 0.
      ' TauxNotifElectronique returns 0 when the total is 0, which avoids a division by zero.
      ' Otherwise it divides as decimals rather than integers: with 3 paper and 1 electronic
      ' movements it gives 1/4 = 0.25, where integer division would give 0. CONVERT to
      ' decimal(5,0) accepts counts up to 99999.
      sql = "CREATE VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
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
         "         c.AvecCvoOvinsCaprins" & Environment.NewLine &
         "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
         "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
         "  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & Environment.NewLine &
         "             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
         "             GROUP BY CdComplCotisation) vol" & Environment.NewLine &
         "  ON vol.CdComplCotisation = c.IdComplCotisation;"
      ' The view is created only after both ALTER COLUMN statements and the index rebuild, so it
      ' binds to the new NOT NULL definitions. It is sent as a single statement because CREATE
      ' VIEW must be the only statement in its batch.
      Me.EnqueueWithInfo(sql)

      ' ========================================================================
      ' Modification de la table FAC_TARIF_ARTICLE
      ' ========================================================================
      Me.Enqueue("ALTER TABLE dbo.FAC_TARIF_ARTICLE ALTER COLUMN CdCategorie varchar(5) NOT NULL")
      ' Both FAC_TARIF_ARTICLE columns become NOT NULL, so a NULL in CdCategorie or CdReference
      ' makes the ALTER fail. If the current columns are wider, values longer than 5 or 10
      ' characters also make it fail instead of being cut.
      Me.Enqueue("ALTER TABLE dbo.FAC_TARIF_ARTICLE ALTER COLUMN CdReference varchar(10) NOT NULL")

      ' ========================================================================
      ' Modification de la table FAC_MUSE_TITRE
      ' ========================================================================
      Me.Enqueue("ALTER TABLE dbo.FAC_MUSE_TITRE ALTER COLUMN DiffMontantMuse decimal(15, 3) NOT NULL")
   End Sub

End Class
End Namespace
