' Moves the InterServicesData schema from version 179 to 180 by queuing SQL text with Enqueue and
' EnqueueWithInfo. The class only builds strings, in a set order. FillSqlCommands first queues a
' reference row. Maj_Vues then rebuilds the invoice views so they carry the billing request's year
' (ExerciceDemFact) and the Bellemex key (BellemexCleRDO). Last, Create_Procedures adds two
' procedures that list invoices for Bellemex. The view steps share one constraint:
' V_FAC_FACTURE_COTISATION is schema-bound to V_FAC_FACTURE, so it is dropped before V_FAC_FACTURE
' is altered and created again afterwards.
Imports GallaTor.Data.SqlServer
Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates

    '''<summary>
    ''' Updater de version de la base InterServiceData :
    '''   Passage de la version 0.17.9 à la version 0.18.0
    '''</summary>
    Friend NotInheritable Class Version0179To0180Updater
        Inherits BaseSqlServerUpdater

#Region "Constructor"

        ''' <summary>
        ''' The class declares no fields, so everything the updater needs is handed to
        ''' BaseSqlServerUpdater here: the worker from InterServicesDataWorker.NewInstance and a
        ''' fresh InterServicesDataChecker for each updater object.
        ''' </summary>
        Public Sub New()
            ' 179 and 180 are the 0.17.9 and 0.18.0 of the class summary written without dots.
            ' Version0180To0181Updater starts at 180, so the two steps chain.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 179, 180)
        End Sub

#End Region

#Region "Private methods"

        ''' <summary>
        ''' The order matters. V_FAC_FACTURE must expose ExerciceDemFact and BellemexCleRDO before
        ''' the first procedure is created. When SQL Server compiles CREATE PROCEDURE, it checks
        ''' column names against views that already exist.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Adds the reference row LCOMPT/OCTA with Ordre set to NULL explicitly. It uses
            ' Enqueue, while the view and procedure statements use EnqueueWithInfo. No existence
            ' test comes before the insert, so on a base that already holds this row the outcome
            ' depends on the keys of REF_DIVERS: a second copy or an error. No view or procedure
            ' in this update reads the LCOMPT code, since they join REF_DIVERS only under FATYFA,
            ' FAORIG, FASTAC and FASTAL.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('LCOMPT', 'OCTA', 'Logiciel BELLEMEX', NULL);")
            ' Queues three statements in this order: drop V_FAC_FACTURE_COTISATION, alter
            ' V_FAC_FACTURE, then create V_FAC_FACTURE_COTISATION again. The create selects
            ' f.ExerciceDemFact and f.BellemexCleRDO, so it has to follow the alter that puts
            ' those columns in V_FAC_FACTURE.
            Maj_Vues()
            ' Runs last, once both views are in place. Both statements are CREATE PROCEDURE rather
            ' than ALTER, and nothing drops the procedures first. SQL Server therefore rejects
            ' either statement if a procedure of that name already exists.
            Create_Procedures()
        End Sub

        ''' <summary>
        ''' V_FAC_FACTURE_COTISATION repeats every V_FAC_FACTURE column by name rather than with
        ''' f.*. A column added to or removed from the first statement therefore has to be added to
        ''' or removed from the second one as well. The two lists match except that the cotisation
        ''' view puts TotalTtcTitre before ResteAPayerTitre.
        ''' </summary>
        Private Sub Maj_Vues()
            ' The drop must come first because SQL Server refuses ALTER VIEW on an object that a
            ' schema-bound view references. V_FAC_FACTURE_COTISATION, created below WITH
            ' SCHEMABINDING over dbo.V_FAC_FACTURE, is such a view. Between this drop and the
            ' CREATE at the end of the method the cotisation view does not exist. Anything that
            ' reads it, such as sp_getcol_V_FAC_BILAN_CVO_Facture_DisponibleATM, fails until the
            ' CREATE succeeds.
            EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", True)
            ' With SCHEMABINDING, every object is named with its dbo. schema and columns are
            ' listed one by one, since SELECT * is not allowed. The referenced columns of
            ' FAC_FACTURE, REF_DIVERS and the other sources cannot be altered or dropped while
            ' this view exists. The joins on REF_DIVERS, FAC_PRESTATIONS and REF_ORGANISME are
            ' INNER. An invoice therefore drops out if its TypeFacture, OrigineCreation or Statut
            ' lacks a row under FATYFA, FAORIG, FASTAC or FASTAL, or if its prestation or
            ' organisme is missing. For example, a Statut present under FASTAC but not under
            ' FASTAL hides the invoice. A ValRef repeated under one CodeRef makes the invoice
            ' appear twice. ExerciceDemFact is the billing request's Annee, not f.Annee, and is
            ' NULL when there is no request. The title columns and BellemexCleRDO are NULL when no
            ' FAC_MUSE_TITRE or V_FAC_FACTURE_RDO row matches. If V_FAC_FACTURE_RDO has several
            ' rows for one IdFacture, the invoice appears that many times.
            EnqueueWithInfo("ALTER VIEW dbo.V_FAC_FACTURE" & Environment.NewLine &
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
                            "         df.Annee AS ExerciceDemFact," & Environment.NewLine &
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
                            "         oct.BellemexCleRDO," & Environment.NewLine &
                            "         tit.CdComptabilite," & Environment.NewLine &
                            "         tit.Exercice," & Environment.NewLine &
                            "         tit.DtTitre," & Environment.NewLine &
                            "         tit.NumTitre," & Environment.NewLine &
                            "         tit.ResteAPayer AS ResteAPayerTitre," & Environment.NewLine &
                            "         tit.TotalTTC AS TotalTtcTitre," & Environment.NewLine &
                            "         tit.DtDerniereRelance," & Environment.NewLine &
                            "         tit.NiveauRelance" & Environment.NewLine &
                            "  FROM ((((((((dbo.FAC_FACTURE f" & Environment.NewLine &
                            "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FATYFA') AS RF_FATYFA ON f.TypeFacture = RF_FATYFA.ValRef)" & Environment.NewLine &
                            "  INNER JOIN dbo.FAC_PRESTATIONS p ON f.CdPrestation = p.IdPrestation)" & Environment.NewLine &
                            "  LEFT JOIN dbo.FAC_DEMANDE_FACTURATION df ON f.CdDemandeFact = df.IdDemFact)" & Environment.NewLine &
                            "  LEFT JOIN dbo.FAC_MUSE_TITRE tit ON f.CdMuseTitre = tit.IdMuseTitre)" & Environment.NewLine &
                            "  LEFT JOIN dbo.V_FAC_FACTURE_RDO oct ON f.IdFacture = oct.IdFacture)" & Environment.NewLine &
                            "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FAORIG') AS RF_FAORIG ON f.OrigineCreation = RF_FAORIG.ValRef)" & Environment.NewLine &
                            "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAC') AS RF_FASTAC ON f.Statut = RF_FASTAC.ValRef)" & Environment.NewLine &
                            "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAL') AS RF_FASTAL ON f.Statut = RF_FASTAL.ValRef)" & Environment.NewLine &
                            "  INNER JOIN dbo.REF_ORGANISME o ON f.CdOrganisme = o.IdOrganisme;")

            ' Built on the altered V_FAC_FACTURE, so it inherits that view's dropped and repeated
            ' invoices. It keeps only invoices whose CdComplCotisation matches a
            ' FAC_COMPL_COTISATION row, so a NULL CdComplCotisation drops the invoice. The vol
            ' subquery is grouped by CdComplCotisation, which gives one row per cotisation and
            ' adds no duplicates; ISNULL turns a missing count into 0. NbMvtTotal counts NULL as 0
            ' and leaves out NbMvtIgnore. For TauxNotifElectronique, 30 paper and 10 electronic
            ' give 10/40, returned as 0.250000. A count of 100000 or more overflows decimal(5,0)
            ' and raises an error.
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
                            "         f.ExerciceDemFact," & Environment.NewLine &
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
                            "         f.BellemexCleRDO," & Environment.NewLine &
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
        End Sub

        Private Sub Create_Procedures()

            ' Lists non-cancelled invoices whose BellemexCleRDO is not NULL. ExerciceDemFact and
            ' CdOrganisme are matched with LIKE, so '%' selects all. An invoice without a billing
            ' request has a NULL ExerciceDemFact and never matches, even with '%'. @TestPaye=0
            ' ignores payment. With @TestPaye=1, @EstPaye=1 keeps invoices with ResteAPayer=0 or
            ' Statut 'PA', and @EstPaye=0 keeps those with ResteAPayer>0 and a Statut other than
            ' 'PA'. An invoice with a negative or NULL ResteAPayer and a Statut other than 'PA'
            ' fits neither, and a NULL @TestPaye returns nothing. Rows carry FAC_FACTURE's
            ' columns, sorted by BellemexCleRDO. The WITH must stay the first statement of the
            ' body, or follow a statement ended by a semicolon.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_TransmisBellemex" & Environment.NewLine &
                            "       @ExerciceDemFact varchar(2)," & Environment.NewLine &
                            "       @CdOrganisme varchar(5)," & Environment.NewLine &
                            "       @TestPaye bit," & Environment.NewLine &
                            "       @EstPaye bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     WITH" & Environment.NewLine &
                            "     tmpListeFactBellemex /* Recherche des factures non annulées transmises à BELLEMEX selon les critères définis */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT f.IdFacture," & Environment.NewLine &
                            "                f.Statut," & Environment.NewLine &
                            "                f.ResteAPayer," & Environment.NewLine &
                            "                f.BellemexCleRDO" & Environment.NewLine &
                            "         FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
                            "         WHERE (" & Environment.NewLine &
                            "                (f.BellemexCleRDO IS NOT NULL)" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (f.ExerciceDemFact like @ExerciceDemFact)" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (f.Annule=0)" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (f.CdOrganisme like @CdOrganisme)" & Environment.NewLine &
                            "               )" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmpFiltrePaye /* Recherche des factures si filtre sur paiement */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmpListeFactBellemex fo" & Environment.NewLine &
                            "         WHERE (" & Environment.NewLine &
                            "                (@TestPaye=1)" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (" & Environment.NewLine &
                            "                 ((@EstPaye=1) AND ((fo.ResteAPayer=0) OR (fo.Statut='PA')))" & Environment.NewLine &
                            "                 OR" & Environment.NewLine &
                            "                 ((@EstPaye=0) AND (fo.ResteAPayer>0) AND (fo.Statut<>'PA'))" & Environment.NewLine &
                            "                )" & Environment.NewLine &
                            "               )" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               (@TestPaye=0)" & Environment.NewLine &
                            "        )" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                            "     SELECT fa.*" & Environment.NewLine &
                            "     FROM dbo.FAC_FACTURE fa" & Environment.NewLine &
                            "     INNER JOIN tmpFiltrePaye pa" & Environment.NewLine &
                            "     ON (pa.IdFacture = fa.IdFacture)" & Environment.NewLine &
                            "     ORDER BY pa.BellemexCleRDO ASC;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' Unlike the procedure above, selection ignores BellemexCleRDO. It takes non-cancelled
            ' invoices whose billing request has TypeFacture 'O'. The CodeComptabilite is read
            ' from the request's organisme, not from the invoice's CdOrganisme. It is compared
            ' with plain equality, so wildcards are not expanded. The INNER JOIN drops invoices
            ' with no billing request. The payment flags behave as in
            ' sp_getcol_FAC_FACTURE_TransmisBellemex. Rows come in request order: year, request
            ' number, then invoice NumOrdre.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_TransmisBellemex_All" & Environment.NewLine &
                            "       @CdComptabilite varchar(3)," & Environment.NewLine &
                            "       @TestPaye bit," & Environment.NewLine &
                            "       @EstPaye bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "   SELECT f.*" & Environment.NewLine &
                            "   FROM dbo.FAC_FACTURE f" & Environment.NewLine &
                            "   INNER JOIN dbo.FAC_DEMANDE_FACTURATION df ON f.CdDemandeFact = df.IdDemFact" & Environment.NewLine &
                            "   INNER JOIN dbo.REF_ORGANISME org ON df.CdOrganisme = org.IdOrganisme" & Environment.NewLine &
                            "   WHERE f.Annule=0" & Environment.NewLine &
                            "     AND org.CodeComptabilite=@CdComptabilite" & Environment.NewLine &
                            "     AND df.TypeFacture='O'" & Environment.NewLine &
                            "     AND (((@TestPaye=1)" & Environment.NewLine &
                            "           AND" & Environment.NewLine &
                            "           (" & Environment.NewLine &
                            "            ((@EstPaye=1) AND ((f.ResteAPayer=0) OR (f.Statut='PA')))" & Environment.NewLine &
                            "              OR" & Environment.NewLine &
                            "            ((@EstPaye=0) AND (f.ResteAPayer>0) AND (f.Statut<>'PA'))" & Environment.NewLine &
                            "           )" & Environment.NewLine &
                            "          ) OR (@TestPaye=0))" & Environment.NewLine &
                            "   ORDER BY df.Annee, df.NumDemande, f.NumOrdre;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

        End Sub

#End Region

    End Class

End Namespace
