Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Moves the schema from version 35 to 36. It adds an index on FAC_FACTURE and redefines
''' V_FAC_FACTURE_COTISATION.
''' </summary>
Friend NotInheritable Class Version0035To0036Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' Builds the updater with a new InterServicesDataChecker and the
    ''' InterServicesDataWorker.NewInstance result, like the 34-to-35 step, differing only in the
    ''' version pair.
    ''' </summary>
    Public Sub New()
        ' The source version 35 must equal the target of Version0034To0035Updater so the two steps
        ' chain without a gap. The target 36 is the version this step moves the schema to.
        MyBase.New(InterServicesDataWorker.NewInstance, _
                   New InterServicesDataChecker, _
                   35, 36)
    End Sub

    ''' <summary>
    ''' Enqueues two independent statements in order, the index first and then the view. SQL Server
    ''' requires ALTER VIEW to begin its batch, so it cannot be appended to the index string.
    ''' SCHEMABINDING also demands two-part names, which is why both sources are written as
    ''' dbo.V_FAC_FACTURE and dbo.FAC_COMPL_COTISATION. NbMvtTotal treats NULL as 0, so NULL paper
    ''' and 4 electronic give a total of 4 and a rate of 1. Dividing two decimal(5,0) values yields
    ''' decimal(11,6), so 1 of 3 gives 0.333333. The int 0 branch is raised to that decimal type by
    ''' the CASE.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        ' The leading key DtMiseEnFact serves searches that filter on that column. The other keys
        ' let such queries read IdFacture, NumTiers, CdComplCotisation, TypeFacture,
        ' OrigineCreation and Statut from the index alone. With DROP_EXISTING = OFF, this
        ' statement fails if FAC_FACTURE_idx12 already exists. ONLINE = OFF locks the table while
        ' the index builds.
        EnqueueWithInfo("CREATE NONCLUSTERED INDEX [FAC_FACTURE_idx12] ON [dbo].[FAC_FACTURE]" & Environment.NewLine & _
                        "  ([DtMiseEnFact], [IdFacture], [NumTiers], [CdComplCotisation], [TypeFacture], [OrigineCreation], [Statut])" & Environment.NewLine & _
                        "WITH (" & Environment.NewLine & _
                        "  PAD_INDEX = OFF," & Environment.NewLine & _
                        "  DROP_EXISTING = OFF," & Environment.NewLine & _
                        "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine & _
                        "  SORT_IN_TEMPDB = OFF," & Environment.NewLine & _
                        "  ONLINE = OFF," & Environment.NewLine & _
                        "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine & _
                        "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine & _
                        "ON [PRIMARY]")

        ' ALTER VIEW replaces the whole column list, so any column left out here disappears for
        ' every reader of the view. SCHEMABINDING requires V_FAC_FACTURE to be schema-bound as
        ' well, and it blocks changes to the referenced columns of both sources. The inner join
        ' hides invoices whose CdComplCotisation is NULL or matches no FAC_COMPL_COTISATION row.
        ' TauxNotifElectronique is electronic / (paper + electronic), expressed as a fraction
        ' between 0 and 1. NULL counts as 0, and a zero total gives 0 instead of a divide-by-zero
        ' error. For example, 3 paper and 1 electronic give 0.25. The decimal(5,0) conversion
        ' overflows once the electronic count or the total exceeds 99999.
        EnqueueWithInfo("ALTER VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine & _
                        "WITH SCHEMABINDING" & Environment.NewLine & _
                        "AS" & Environment.NewLine & _
                        "  SELECT f.IdFacture," & Environment.NewLine & _
                        "         f.TypeTiers," & Environment.NewLine & _
                        "         f.CpTiers," & Environment.NewLine & _
                        "         f.NumTiers," & Environment.NewLine & _
                        "         f.NumDetenteur," & Environment.NewLine & _
                        "         f.TypeFacture," & Environment.NewLine & _
                        "         f.Annee," & Environment.NewLine & _
                        "         f.NumOrdre," & Environment.NewLine & _
                        "         f.Civilite," & Environment.NewLine & _
                        "         f.Nom," & Environment.NewLine & _
                        "         f.Adresse," & Environment.NewLine & _
                        "         f.Adresse2," & Environment.NewLine & _
                        "         f.CodePostal," & Environment.NewLine & _
                        "         f.Ville," & Environment.NewLine & _
                        "         f.CdOrganisme," & Environment.NewLine & _
                        "         f.DtCreation," & Environment.NewLine & _
                        "         f.UserCreation," & Environment.NewLine & _
                        "         f.OrigineCreation," & Environment.NewLine & _
                        "         f.DtMiseEnFact," & Environment.NewLine & _
                        "         f.CdDemandeFact," & Environment.NewLine & _
                        "         f.DtLimitePaiement," & Environment.NewLine & _
                        "         f.DtTitre," & Environment.NewLine & _
                        "         f.NumTitre," & Environment.NewLine & _
                        "         f.AnneeTitre," & Environment.NewLine & _
                        "         f.Annule," & Environment.NewLine & _
                        "         f.DtValeur," & Environment.NewLine & _
                        "         f.Statut," & Environment.NewLine & _
                        "         f.DtAnnulation," & Environment.NewLine & _
                        "         f.MotifAnnulation," & Environment.NewLine & _
                        "         f.UserAnnulation," & Environment.NewLine & _
                        "         f.Observations," & Environment.NewLine & _
                        "         f.SectCL," & Environment.NewLine & _
                        "         f.MoisCL," & Environment.NewLine & _
                        "         f.DtRealisationPrestation," & Environment.NewLine & _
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
                        "         c.CdTypeCotisation," & Environment.NewLine & _
                        "         c.Commentaire," & Environment.NewLine & _
                        "         c.Categorie," & Environment.NewLine & _
                        "         c.AdhNotifElectronique," & Environment.NewLine & _
                        "         c.DtEditLivreBovin," & Environment.NewLine & _
                        "         c.NbBovins," & Environment.NewLine & _
                        "         c.NbPagesLivreBovin," & Environment.NewLine & _
                        "         c.NbMvtPapier," & Environment.NewLine & _
                        "         c.NbMvtElectronique," & Environment.NewLine & _
                        "         c.NbMvtIgnore," & Environment.NewLine & _
                        "         (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)) AS NbMvtTotal," & Environment.NewLine & _
                        "         (CASE (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0))" & Environment.NewLine & _
                        "          WHEN 0" & Environment.NewLine & _
                        "          THEN 0" & Environment.NewLine & _
                        "          ELSE CONVERT(decimal(5,0),ISNULL(c.NbMvtElectronique,0)) / CONVERT(decimal(5,0),(ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)))" & Environment.NewLine & _
                        "          END) AS TauxNotifElectronique," & Environment.NewLine & _
                        "         c.AvecRemise," & Environment.NewLine & _
                        "         c.QuantiteRemise," & Environment.NewLine & _
                        "         c.AvecRemiseNotifElectronique," & Environment.NewLine & _
                        "         c.AvecPartASDA," & Environment.NewLine & _
                        "         c.AvecPartGDS," & Environment.NewLine & _
                        "         c.AvecPartFDSEA," & Environment.NewLine & _
                        "         c.AvecPartEDE," & Environment.NewLine & _
                        "         c.AvecPartCaisseSolidarite," & Environment.NewLine & _
                        "         c.AvecRemboursementN98," & Environment.NewLine & _
                        "         c.NbTotalN98," & Environment.NewLine & _
                        "         c.NbRemboursementN98," & Environment.NewLine & _
                        "         c.AvecCvoBovins," & Environment.NewLine & _
                        "         c.UbeVache," & Environment.NewLine & _
                        "         c.UbeAutreBovins," & Environment.NewLine & _
                        "         c.AvecForfaitBovins," & Environment.NewLine & _
                        "         c.AvecNbBovins," & Environment.NewLine & _
                        "         c.AvecForfaitOC," & Environment.NewLine & _
                        "         c.AvecForfaitCvoOC," & Environment.NewLine & _
                        "         c.AvecCvoOvins," & Environment.NewLine & _
                        "         c.AvecCvoCaprins," & Environment.NewLine & _
                        "         c.AnneeRecensementOC," & Environment.NewLine & _
                        "         c.OvinsLaitReproducteurs," & Environment.NewLine & _
                        "         c.OvinsViandeReproducteurs," & Environment.NewLine & _
                        "         c.CaprinsLaitReproducteurs," & Environment.NewLine & _
                        "         c.CaprinsViandeReproducteurs," & Environment.NewLine & _
                        "         c.OvinsEngraissesAnneePassee," & Environment.NewLine & _
                        "         c.CaprinsEngraissesAnneePassee," & Environment.NewLine & _
                        "         c.ModeNbBovins," & Environment.NewLine & _
                        "         c.AvecAboNotifElec," & Environment.NewLine & _
                        "         c.EstAboEstElevageBovin," & Environment.NewLine & _
                        "         c.EstAboEstElevageOvin," & Environment.NewLine & _
                        "         c.EstAboSiteNeutreBovin," & Environment.NewLine & _
                        "         c.EstAboSiteNeutreOvin," & Environment.NewLine & _
                        "         c.EstAboFTP," & Environment.NewLine & _
                        "         c.AvecAboCPB," & Environment.NewLine & _
                        "         c.AvecDocCircOC," & Environment.NewLine & _
                        "         c.NbDocCircOC" & Environment.NewLine & _
                        "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine & _
                        "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation;")

    End Sub

End Class
End Namespace
