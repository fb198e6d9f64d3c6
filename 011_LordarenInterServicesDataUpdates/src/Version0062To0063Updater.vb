Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports Lordaren.Core
Imports Lordaren.Core.Lordaren.Core.FAC
Imports Lordaren.InterServices.Data

Namespace Lordaren.InterServices.Data.Updates


    ''' <summary>
    ''' Queues the SQL that moves the InterServices database from schema version 62 to 63. The only
    ''' statements that run while the queue is filled are the read of invoices lacking a number.
    ''' </summary>
    Friend NotInheritable Class Version0062To0063Updater

        Inherits BaseSqlServerUpdater


        ''' <summary>
        ''' The base class receives a worker from InterServicesDataWorker.NewInstance and a new
        ''' InterServicesDataChecker along with the version pair. UpdateEmptyNumOrdreFacture calls
        ''' that same NewInstance member for its immediate read rather than using anything stored by
        ''' this constructor, so that read does not depend on what the base does with the worker
        ''' passed here.
        ''' </summary>
        Public Sub New()
            ' The two numbers are the version pair in the class name and should stay in step with
            ' it.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 62, 63)

        End Sub

        ''' <summary>
        ''' Step order matters only between the first two calls. Invoice numbers must be complete
        ''' before MajFacture makes NumOrdre NOT NULL and unique. The later calls each drop a
        ''' sp_getmax_ procedure and rewrite the matching Action_ procedure, which then computes its
        ''' next number inside its own insert.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            '----------------------------
            UpdateEmptyNumOrdreFacture()
            ' This must run after UpdateEmptyNumOrdreFacture. Inside it, the views are dropped
            ' before the column change and recreated after it.
            MajFacture()
            ' From here on, no call reads the database while the queue is filled; each one only
            ' queues procedure text. Six of these seven calls count their next number over every
            ' organisme sharing the caller's CodeComptabilite, joined through REF_ORGANISME.
            ' MajLotCommande counts per CdOrganisme alone, and MajFacture above counts per
            ' CdOrganisme across all years.
            MajCommande()
            ' The year column that splits each sequence differs by table. Slips and both ATM
            ' tables use AnneeCompta, orders and payment batches use CdAnnee, and billing requests
            ' and order batches use Annee. Renaming any of these columns touches both the MAX
            ' query and the insert of the matching procedure.
            MajBordereau()
            ' MajBordereauATM and MajBordTransDetteATM are the only calls whose procedures keep
            ' the running maximum in a tinyint. Every other procedure rewritten here,
            ' Action_FAC_FACTURE included, uses smallint. A stored maximum beyond the declared
            ' type's range cannot be read into @NextNum.
            MajBordereauATM()
            ' Action_FAC_CDE_LOTCOMMANDES is the only procedure rewritten here without a
            ' @CdComptabilite parameter, and its list runs @MODE, @IdLotCommande, @CdOrganisme. In
            ' the other six, @CdComptabilite comes second, so a caller binding arguments by
            ' position must use a different order for this one.
            MajLotCommande()
            ' None of the rewritten procedures hands back the sequence number it assigns. On
            ' insert the OUTPUT parameter receives SCOPE_IDENTITY(), the identity of the new row.
            ' A caller that needs NumDemande or any other sequence number therefore reads the row
            ' back by that identity.
            MajDemFact()
            ' In every rewritten procedure the three modes are tested with separate IF statements.
            ' A @MODE other than 'I', 'U' or 'D' runs none of them, so no row changes and the
            ' OUTPUT parameter keeps the value passed in. Update and delete use the identity
            ' parameter as input, and a value matching no row changes nothing.
            MajLotPaiement()
            ' Each U branch sets every column it lists from the parameters, so a NULL argument
            ' clears that column, and a caller changing one field has to pass all the others back
            ' unchanged. The sequence number is never listed. Action_FAC_FACTURE and
            ' Action_FAC_CDE_COMMANDE also leave out their GETDATE() creation date, and
            ' Action_FAC_FACTURE leaves out UserCreation as well.
            MajBordTransDetteATM()
            '----------------------------
        End Sub

        ''' <summary>
        ''' Gives every invoice whose NumOrdre is NULL a number one above the highest already used
        ''' for its year and organisme. The rows are read now, while the queue is being filled, but
        ''' each queued UPDATE works out its MAX only when it runs. Rows of one group queued one
        ''' after another therefore get consecutive numbers: if the highest NumOrdre for one Annee
        ''' and CdOrganisme is 40 and that group has two NULL rows, the first becomes 41 and the
        ''' second 42. MAX skips NULLs, so the rows still waiting for a number never raise the base.
        ''' </summary>
        Private Sub UpdateEmptyNumOrdreFacture()
            ' This read runs immediately against the current database, not through the queue. It
            ' returns only the columns the UPDATEs below need.
            Dim dt As DataTable = InterServicesDataWorker.NewInstance.GetDataTable(Nothing, CommandType.Text, "SELECT IdFacture, Annee, CdOrganisme FROM dbo.FAC_FACTURE WHERE NumOrdre IS NULL;")
            ' When no invoice lacks a number, nothing at all is queued here, the two fixed rows
            ' below included.
            If (dt IsNot Nothing AndAlso dt.Rows.Count <> 0) Then
                ' These two rows are queued before the rows read from the table, with their year
                ' and organisme written in directly rather than read. Within their groups they are
                ' therefore numbered before any row the loop handles. The statements have no
                ' NumOrdre IS NULL test, so each of the two rows gets a fresh number even if it
                ' already holds one.
                Enqueue("UPDATE dbo.FAC_FACTURE SET NumOrdre=(SELECT (MAX(NumOrdre) + 1) FROM dbo.FAC_FACTURE WHERE ((Annee='{1}') AND (CdOrganisme='{2}'))) WHERE IdFacture={0};".ToFormatInvariant(12598, "07", "EDE67"))
                ' The year and organisme for this row are written in rather than read from it, so
                ' IdFacture 39103 is numbered within the group of Annee '09' and CdOrganisme
                ' 'CRAEL' whatever its own columns hold. If no invoice has that IdFacture, the
                ' UPDATE matches no row and nothing changes. The same holds for 12598 above.
                Enqueue("UPDATE dbo.FAC_FACTURE SET NumOrdre=(SELECT (MAX(NumOrdre) + 1) FROM dbo.FAC_FACTURE WHERE ((Annee='{1}') AND (CdOrganisme='{2}'))) WHERE IdFacture={0};".ToFormatInvariant(39103, "09", "CRAEL"))
                ' The SELECT has no ORDER BY, so within a group the numbers follow whatever order
                ' the rows come back in. Each group needs at least one invoice that already has a
                ' number. When all of a group's NumOrdre are NULL, MAX is NULL and NULL + 1 stays
                ' NULL, so every row of the group stays NULL and the NOT NULL column change queued
                ' by MajFacture fails. If 12598 or 39103 also comes back from the read, it is
                ' updated a second time here and numbered afresh within the group its own columns
                ' name.
                For Each dr As DataRow In dt.Rows
                    ' Placeholder {0} is IdFacture, {1} is Annee and {2} is CdOrganisme. Annee and
                    ' CdOrganisme go into the SQL as quoted literals, so every single quote in
                    ' them is doubled first. IdFacture is written in unquoted, exactly as read.
                    Enqueue("UPDATE dbo.FAC_FACTURE SET NumOrdre=(SELECT (MAX(NumOrdre) + 1) FROM dbo.FAC_FACTURE WHERE ((Annee='{1}') AND (CdOrganisme='{2}'))) WHERE IdFacture={0};".ToFormatInvariant(dr("IdFacture"), Convert.ToString(dr("Annee")).Replace("'", "''"), Convert.ToString(dr("CdOrganisme")).Replace("'", "''")))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Steps run in dependency order. V_FAC_A_FACTURER and V_FAC_FACTURE_COTISATION both name
        ''' dbo.V_FAC_FACTURE, so that view must exist when they are created. The two-part dbo.
        ''' names in all three view bodies are what WITH SCHEMABINDING requires. Afterwards, new
        ''' invoices continue the organisme's highest number over all years. If year '08' reached 40
        ''' and UpdateEmptyNumOrdreFacture numbered year '09' up to 15, the next '09' invoice gets
        ''' 41, so that year's numbers jump from 15 to 41.
        ''' </summary>
        Private Sub MajFacture()
            ' The Action_FAC_FACTURE procedure rewritten at the end of this method numbers an
            ' inserted invoice itself. It takes MAX(NumOrdre) over all invoices of @CdOrganisme,
            ' whatever their year, and adds one, starting at 1 when the organisme has none.
            ' Because the count runs across years, a new year does not restart at 1: if an
            ' organisme's invoices reach 120, its first invoice of the next year gets 121.
            ' @NextNum is smallint, so it holds at most 32767. Update mode never writes NumOrdre,
            ' DtCreation or UserCreation. If an update changes Annee or CdOrganisme, the row keeps
            ' its old number, and the unique index then checks that number against the new group.
            EnqueueDropProcedure("dbo.sp_getmax_FAC_FACTURE", True)
            ' V_FAC_FACTURE_COTISATION and V_FAC_A_FACTURER both select from V_FAC_FACTURE, so
            ' they are dropped before it and created after it. V_FAC_FACTURE_COTISATION keeps only
            ' invoices with a matching FAC_COMPL_COTISATION row and adds its columns. NbMvtTotal
            ' counts a NULL movement count as 0. TauxNotifElectronique is electronic movements
            ' over total movements, and is forced to 0 when the total is 0 so that no division by
            ' zero takes place. For example, 30 paper and 10 electronic give 10 / 40 = 0.25. Both
            ' operands are cast to decimal(5,0), which holds at most 99999. NbElementsVolaille is
            ' the number of FAC_COMPL_COTISATION_VOLAILLES rows for the complement, or 0 when
            ' there are none.
            EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", True)
            ' V_FAC_A_FACTURER lists invoices of type F or P that have no billing request, are not
            ' cancelled and have nothing paid. An invoice without CdComplCotisation must also have
            ' no DtMiseEnFact. An invoice with CdComplCotisation must instead have no DtTitre, and
            ' its DtMiseEnFact is not checked. Because the view reads V_FAC_FACTURE, it only sees
            ' the invoices that view keeps.
            EnqueueDropView("dbo.V_FAC_A_FACTURER", True)
            ' All three views are created WITH SCHEMABINDING. While V_FAC_FACTURE exists, SQL
            ' Server refuses to alter the FAC_FACTURE columns it references, NumOrdre among them,
            ' so the view must be gone before the ALTER COLUMN below. V_FAC_FACTURE inner-joins
            ' REF_DIVERS four times: FATYFA on TypeFacture, FAORIG on OrigineCreation, and FASTAC
            ' and FASTAL both on Statut, giving the short and long status labels. It also
            ' inner-joins FAC_PRESTATIONS and REF_ORGANISME. An invoice lacking any one of these
            ' matches is left out of this view and of the two views built on it.
            EnqueueDropView("dbo.V_FAC_FACTURE", True)
            '----------------------------
            Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN NumOrdre SmallInt NOT NULL;")
            ' The index fails to build if two invoices share organisme, year and number, so the
            ' numbering step must leave no such pair. From here on it rejects any insert or update
            ' that would repeat a number within one organisme and year.
            EnqueueCreateUniqueIndex("dbo.FAC_FACTURE", "FAC_FACTURE_uq", "CdOrganisme, Annee, NumOrdre", "PRIMARY")
            '----------------------------
            ' v_fac_facture
            '----------------------------
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT f.IdFacture," & Environment.NewLine &
                            "         f.TypeTiers," & Environment.NewLine &
                            "         f.CpTiers," & Environment.NewLine &
                            "         f.NumTiers," & Environment.NewLine &
                            "         f.NumDetenteur," & Environment.NewLine &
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
                            "         f.DtRejetPrelevement," & Environment.NewLine &
                            "         f.DtDerniereRelanceCompta," & Environment.NewLine &
                            "         f.RangDerniereRelanceCompta," & Environment.NewLine &
                            "         f.CdBordereauATM" & Environment.NewLine &
                            "  FROM (((((dbo.FAC_FACTURE f" & Environment.NewLine &
                            "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FATYFA') AS RF_FATYFA ON f.TypeFacture = RF_FATYFA.ValRef)" & Environment.NewLine &
                            "  INNER JOIN dbo.FAC_PRESTATIONS p ON f.CdPrestation = p.IdPrestation)" & Environment.NewLine &
                            "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FAORIG') AS RF_FAORIG ON f.OrigineCreation = RF_FAORIG.ValRef)" & Environment.NewLine &
                            "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAC') AS RF_FASTAC ON f.Statut = RF_FASTAC.ValRef)" & Environment.NewLine &
                            "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAL') AS RF_FASTAL ON f.Statut = RF_FASTAL.ValRef)" & Environment.NewLine &
                            "  INNER JOIN dbo.REF_ORGANISME o ON f.CdOrganisme = o.IdOrganisme;")
            '----------------------------
            ' v_fac_a_facturer
            '----------------------------
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_A_FACTURER" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT p.IdPrestation," & Environment.NewLine &
                            "         p.CodePrestation," & Environment.NewLine &
                            "         p.CdOrganisme," & Environment.NewLine &
                            "         p.CdCategorie," & Environment.NewLine &
                            "         p.LibPrestation," & Environment.NewLine &
                            "         f.Annee," & Environment.NewLine &
                            "         f.TypeFacture," & Environment.NewLine &
                            "         f.IDFacture" & Environment.NewLine &
                            "  FROM dbo.FAC_PRESTATIONS p" & Environment.NewLine &
                            "  INNER JOIN dbo.V_FAC_FACTURE f ON p.IdPrestation = f.CdPrestation" & Environment.NewLine &
                            "  WHERE ((f.CdComplCotisation Is Null)" & Environment.NewLine &
                            "     AND (f.TypeFacture IN ('F','P'))" & Environment.NewLine &
                            "     AND (f.DtMiseEnFact Is Null)" & Environment.NewLine &
                            "     AND (f.CdDemandeFact Is Null)" & Environment.NewLine &
                            "     AND (f.Annule=0)" & Environment.NewLine &
                            "     AND (f.TotalPaye=0))" & Environment.NewLine &
                            "  OR ((f.CdComplCotisation Is Not Null)" & Environment.NewLine &
                            "     AND (f.TypeFacture IN ('F','P'))" & Environment.NewLine &
                            "     AND (f.CdDemandeFact Is Null)" & Environment.NewLine &
                            "     AND (f.DtTitre Is Null)" & Environment.NewLine &
                            "     AND (f.Annule=0)" & Environment.NewLine &
                            "     AND (f.TotalPaye=0))")
            '----------------------------
            ' v_fac_facture_cotisation
            '----------------------------
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT f.IdFacture," & Environment.NewLine &
                            "         f.TypeTiers," & Environment.NewLine &
                            "         f.CpTiers," & Environment.NewLine &
                            "         f.NumTiers," & Environment.NewLine &
                            "         f.NumDetenteur," & Environment.NewLine &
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
                            "         f.DtRejetPrelevement," & Environment.NewLine &
                            "         f.DtDerniereRelanceCompta," & Environment.NewLine &
                            "         f.RangDerniereRelanceCompta," & Environment.NewLine &
                            "         f.CdBordereauATM," & Environment.NewLine &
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
                            "         ISNULL(vol.NbElements, 0) AS NbElementsVolaille" & Environment.NewLine &
                            "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
                            "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
                            "  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & Environment.NewLine &
                            "             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                            "             GROUP BY CdComplCotisation) vol" & Environment.NewLine &
                            "  ON vol.CdComplCotisation = c.IdComplCotisation;")
            '----------------------------
            'dbo.Action_FAC_FACTURE
            '----------------------------
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_FACTURE" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdFacture int OUTPUT," & Environment.NewLine &
                            "       @TypeTiers int," & Environment.NewLine &
                            "       @CpTiers char(2)," & Environment.NewLine &
                            "       @NumTiers char(8)," & Environment.NewLine &
                            "       @Annee char(2)," & Environment.NewLine &
                            "       @Civilite varchar(4)," & Environment.NewLine &
                            "       @Nom varchar(30)," & Environment.NewLine &
                            "       @Adresse varchar(30)," & Environment.NewLine &
                            "       @Adresse2 varchar(30)," & Environment.NewLine &
                            "       @CodePostal char(5)," & Environment.NewLine &
                            "       @Ville varchar(30)," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @UserCreation varchar(10)," & Environment.NewLine &
                            "       @OrigineCreation char(1)," & Environment.NewLine &
                            "       @DtMiseEnFact datetime," & Environment.NewLine &
                            "       @CdDemandeFact int," & Environment.NewLine &
                            "       @DtLimitePaiement datetime," & Environment.NewLine &
                            "       @DtTitre datetime," & Environment.NewLine &
                            "       @NumTitre smallint," & Environment.NewLine &
                            "       @AnneeTitre varchar(2)," & Environment.NewLine &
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
                            "       @DtRejetPrelevement datetime," & Environment.NewLine &
                            "       @DtDerniereRelanceCompta datetime," & Environment.NewLine &
                            "       @RangDerniereRelanceCompta tinyint," & Environment.NewLine &
                            "       @CdBordereauATM int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     " & vbTab & vbTab & "DECLARE @NextNum smallint;" & Environment.NewLine &
                            "     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(NumOrdre)" & Environment.NewLine &
                            "     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_FACTURE" & Environment.NewLine &
                            "     " & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  WHERE CdOrganisme=@CdOrganisme" & Environment.NewLine &
                            "               " & vbTab & "             )" & Environment.NewLine &
                            "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine &
                            Environment.NewLine &
                            "            INSERT INTO dbo.FAC_FACTURE" & Environment.NewLine &
                            "                   (TypeTiers," & Environment.NewLine &
                            "                    CpTiers," & Environment.NewLine &
                            "                    NumTiers," & Environment.NewLine &
                            "                    Annee," & Environment.NewLine &
                            "                    NumOrdre," & Environment.NewLine &
                            "                    Civilite," & Environment.NewLine &
                            "                    Nom," & Environment.NewLine &
                            "                    Adresse," & Environment.NewLine &
                            "                    Adresse2," & Environment.NewLine &
                            "                    CodePostal," & Environment.NewLine &
                            "                    Ville," & Environment.NewLine &
                            "                    CdOrganisme," & Environment.NewLine &
                            "                    DtCreation," & Environment.NewLine &
                            "                    UserCreation," & Environment.NewLine &
                            "                    OrigineCreation," & Environment.NewLine &
                            "                    DtMiseEnFact," & Environment.NewLine &
                            "                    CdDemandeFact," & Environment.NewLine &
                            "                    DtLimitePaiement," & Environment.NewLine &
                            "                    DtTitre," & Environment.NewLine &
                            "                    NumTitre," & Environment.NewLine &
                            "                    AnneeTitre," & Environment.NewLine &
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
                            "                    DtRejetPrelevement," & Environment.NewLine &
                            "                    DtDerniereRelanceCompta," & Environment.NewLine &
                            "                    RangDerniereRelanceCompta," & Environment.NewLine &
                            "                    CdBordereauATM)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@TypeTiers," & Environment.NewLine &
                            "                    @CpTiers," & Environment.NewLine &
                            "                    @NumTiers," & Environment.NewLine &
                            "                    @Annee," & Environment.NewLine &
                            "                    @NextNum + 1," & Environment.NewLine &
                            "                    @Civilite," & Environment.NewLine &
                            "                    @Nom," & Environment.NewLine &
                            "                    @Adresse," & Environment.NewLine &
                            "                    @Adresse2," & Environment.NewLine &
                            "                    @CodePostal," & Environment.NewLine &
                            "                    @Ville," & Environment.NewLine &
                            "                    @CdOrganisme," & Environment.NewLine &
                            "                    GETDATE()," & Environment.NewLine &
                            "                    @UserCreation," & Environment.NewLine &
                            "                    @OrigineCreation," & Environment.NewLine &
                            "                    @DtMiseEnFact," & Environment.NewLine &
                            "                    @CdDemandeFact," & Environment.NewLine &
                            "                    @DtLimitePaiement," & Environment.NewLine &
                            "                    @DtTitre," & Environment.NewLine &
                            "                    @NumTitre," & Environment.NewLine &
                            "                    @AnneeTitre," & Environment.NewLine &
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
                            "                    @DtRejetPrelevement," & Environment.NewLine &
                            "                    @DtDerniereRelanceCompta," & Environment.NewLine &
                            "                    @RangDerniereRelanceCompta," & Environment.NewLine &
                            "                    @CdBordereauATM);" & Environment.NewLine &
                            "            SET @IdFacture = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_FACTURE" & Environment.NewLine &
                            "            SET TypeTiers=@TypeTiers," & Environment.NewLine &
                            "                CpTiers=@CpTiers," & Environment.NewLine &
                            "                NumTiers=@NumTiers," & Environment.NewLine &
                            "                Annee=@Annee," & Environment.NewLine &
                            "                Civilite=@Civilite," & Environment.NewLine &
                            "                Nom=@Nom," & Environment.NewLine &
                            "                Adresse=@Adresse," & Environment.NewLine &
                            "                Adresse2=@Adresse2," & Environment.NewLine &
                            "                CodePostal=@CodePostal," & Environment.NewLine &
                            "                Ville=@Ville," & Environment.NewLine &
                            "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                DtMiseEnFact=@DtMiseEnFact," & Environment.NewLine &
                            "                CdDemandeFact=@CdDemandeFact," & Environment.NewLine &
                            "                DtLimitePaiement=@DtLimitePaiement," & Environment.NewLine &
                            "                DtTitre=@DtTitre," & Environment.NewLine &
                            "                NumTitre=@NumTitre," & Environment.NewLine &
                            "                AnneeTitre=@AnneeTitre," & Environment.NewLine &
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
                            "                DtRejetPrelevement=@DtRejetPrelevement," & Environment.NewLine &
                            "                DtDerniereRelanceCompta=@DtDerniereRelanceCompta," & Environment.NewLine &
                            "                RangDerniereRelanceCompta=@RangDerniereRelanceCompta," & Environment.NewLine &
                            "                CdBordereauATM=@CdBordereauATM" & Environment.NewLine &
                            "            WHERE IdFacture=@IdFacture;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_FACTURE" & Environment.NewLine &
                            "            WHERE IdFacture = @IdFacture;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub


        Private Sub MajCommande()
            ' ALTER PROCEDURE, unlike CREATE, needs Action_FAC_CDE_COMMANDE to exist already, and
            ' it keeps the permissions granted on it. The new body does not call the sp_getmax_
            ' procedure dropped here, so these two statements do not depend on each other's order.
            ' The same holds in each later method.
            EnqueueDropProcedure("dbo.sp_getmax_FAC_CDE_COMMANDE", True)
            ' On insert the procedure sets NumCommande to the highest number among orders of the
            ' same @CdAnnee whose organisme carries CodeComptabilite @CdComptabilite, plus one. It
            ' uses 1 when there are none: orders numbered up to 57 in one year and code give 58,
            ' and another year starts at 1. Organismes sharing one accounting code therefore share
            ' one sequence. @CdComptabilite is used only for this count and is not checked against
            ' @CdOrganisme, so the caller has to pass the code belonging to that organisme.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_CDE_COMMANDE" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @CdComptabilite varchar(3)," & Environment.NewLine &
                            "       @IdCommande int OUTPUT," & Environment.NewLine &
                            "       @CdAnnee char(2)," & Environment.NewLine &
                            "       @CdPrestation int," & Environment.NewLine &
                            "       @TypeTiers int," & Environment.NewLine &
                            "       @CpTiers char(2)," & Environment.NewLine &
                            "       @NumTiers char(8)," & Environment.NewLine &
                            "       @CdFabricant varchar(1)," & Environment.NewLine &
                            "       @TypeFacture char(1)," & Environment.NewLine &
                            "       @TypePaiement varchar(1)," & Environment.NewLine &
                            "       @DetailPaiement varchar(50)," & Environment.NewLine &
                            "       @Commentaire varchar(255)," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdLotCommandes int," & Environment.NewLine &
                            "       @MoisCL varchar(6)," & Environment.NewLine &
                            "       @SectCL varchar(3)," & Environment.NewLine &
                            "       @DtValeur datetime," & Environment.NewLine &
                            "       @DtRealisationPrestation datetime," & Environment.NewLine &
                            "       @NumDetenteur varchar(12)," & Environment.NewLine &
                            "       @BonCommandeUid varchar(20)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     " & vbTab & vbTab & "DECLARE @NextNum smallint;" & Environment.NewLine &
                            "     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(c.NumCommande)" & Environment.NewLine &
                            "     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
                            "     " & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  INNER JOIN dbo.REF_ORGANISME o ON c.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                            "     " & vbTab & vbTab & vbTab & "              WHERE ((c.CdAnnee=@CdAnnee) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                            "               " & vbTab & "             )" & Environment.NewLine &
                            "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine &
                            Environment.NewLine &
                            Environment.NewLine &
                            "            INSERT INTO dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                            "                   (NumCommande," & Environment.NewLine &
                            "                    CdAnnee," & Environment.NewLine &
                            "                    CdPrestation," & Environment.NewLine &
                            "                    TypeTiers," & Environment.NewLine &
                            "                    CpTiers," & Environment.NewLine &
                            "                    NumTiers," & Environment.NewLine &
                            "                    DtCreation," & Environment.NewLine &
                            "                    CdFabricant," & Environment.NewLine &
                            "                    TypeFacture," & Environment.NewLine &
                            "                    TypePaiement," & Environment.NewLine &
                            "                    DetailPaiement," & Environment.NewLine &
                            "                    Commentaire," & Environment.NewLine &
                            "                    CdOrganisme," & Environment.NewLine &
                            "                    CdLotCommandes," & Environment.NewLine &
                            "                    MoisCL," & Environment.NewLine &
                            "                    SectCL," & Environment.NewLine &
                            "                    DtValeur," & Environment.NewLine &
                            "                    DtRealisationPrestation," & Environment.NewLine &
                            "                    NumDetenteur," & Environment.NewLine &
                            "                    BonCommandeUid)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@NextNum + 1," & Environment.NewLine &
                            "                    @CdAnnee," & Environment.NewLine &
                            "                    @CdPrestation," & Environment.NewLine &
                            "                    @TypeTiers," & Environment.NewLine &
                            "                    @CpTiers," & Environment.NewLine &
                            "                    @NumTiers," & Environment.NewLine &
                            "                    GETDATE()," & Environment.NewLine &
                            "                    @CdFabricant," & Environment.NewLine &
                            "                    @TypeFacture," & Environment.NewLine &
                            "                    @TypePaiement," & Environment.NewLine &
                            "                    @DetailPaiement," & Environment.NewLine &
                            "                    @Commentaire," & Environment.NewLine &
                            "                    @CdOrganisme," & Environment.NewLine &
                            "                    @CdLotCommandes," & Environment.NewLine &
                            "                    @MoisCL," & Environment.NewLine &
                            "                    @SectCL," & Environment.NewLine &
                            "                    @DtValeur," & Environment.NewLine &
                            "                    @DtRealisationPrestation," & Environment.NewLine &
                            "                    @NumDetenteur," & Environment.NewLine &
                            "                    @BonCommandeUid);" & Environment.NewLine &
                            "            SET @IdCommande = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                            "            SET CdAnnee=@CdAnnee," & Environment.NewLine &
                            "                CdPrestation=@CdPrestation," & Environment.NewLine &
                            "                TypeTiers=@TypeTiers," & Environment.NewLine &
                            "                CpTiers=@CpTiers," & Environment.NewLine &
                            "                NumTiers=@NumTiers," & Environment.NewLine &
                            "                CdFabricant=@CdFabricant," & Environment.NewLine &
                            "                TypeFacture=@TypeFacture," & Environment.NewLine &
                            "                TypePaiement=@TypePaiement," & Environment.NewLine &
                            "                DetailPaiement=@DetailPaiement," & Environment.NewLine &
                            "                Commentaire=@Commentaire," & Environment.NewLine &
                            "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                CdLotCommandes=@CdLotCommandes," & Environment.NewLine &
                            "                MoisCL=@MoisCL," & Environment.NewLine &
                            "                SectCL=@SectCL," & Environment.NewLine &
                            "                DtValeur=@DtValeur," & Environment.NewLine &
                            "                DtRealisationPrestation=@DtRealisationPrestation," & Environment.NewLine &
                            "                NumDetenteur=@NumDetenteur," & Environment.NewLine &
                            "                BonCommandeUid=@BonCommandeUid" & Environment.NewLine &
                            "            WHERE IdCommande=@IdCommande;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                            "            WHERE IdCommande = @IdCommande;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub


        ''' <summary>
        ''' Every column except NumOrdre comes from the parameters, DtEmission and DtValidation
        ''' included. Update mode leaves NumOrdre as it was set on insert.
        ''' </summary>
        Private Sub MajBordereau()
            ' Organismes sharing a CodeComptabilite share one slip sequence per AnneeCompta. If
            ' one organisme's slips for a year run 1 to 9, the first slip that year of another
            ' organisme with the same code gets 10. A slip whose CdOrganisme has no REF_ORGANISME
            ' row drops out of the inner join and never raises the maximum.
            EnqueueDropProcedure("dbo.sp_getmax_FAC_BORDEREAU", True)
            ' NumOrdre runs per AnneeCompta and accounting code, found through REF_ORGANISME,
            ' starting at 1. @NextNum is smallint, so it holds at most 32767. @CdComptabilite only
            ' drives this count, so it must be the code of @CdOrganisme.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_BORDEREAU" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @CdComptabilite varchar(3)," & Environment.NewLine &
                            "       @IdBordereau int OUTPUT," & Environment.NewLine &
                            "       @AnneeCompta char(2)," & Environment.NewLine &
                            "       @TypeBordereau char(1)," & Environment.NewLine &
                            "       @DtEmission datetime," & Environment.NewLine &
                            "       @DtValidation datetime," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdTypeCotisation int," & Environment.NewLine &
                            "       @CdBordereauATM int," & Environment.NewLine &
                            "       @ModeTri char(1)," & Environment.NewLine &
                            "       @DtEnvoiFichierCompta datetime," & Environment.NewLine &
                            "       @UserEnvoiFichierCompta varchar(50)," & Environment.NewLine &
                            "       @MontantTotal decimal(10,2)," & Environment.NewLine &
                            "       @NbPaiements int," & Environment.NewLine &
                            "       @NbTitresRenseignes int," & Environment.NewLine &
                            "       @TitresCompletes bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     " & vbTab & vbTab & "DECLARE @NextNum smallint;" & Environment.NewLine &
                            "     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(b.NumOrdre)" & Environment.NewLine &
                            "     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_BORDEREAU b" & Environment.NewLine &
                            "     " & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  INNER JOIN dbo.REF_ORGANISME o ON b.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                            "     " & vbTab & vbTab & vbTab & "              WHERE ((b.AnneeCompta=@AnneeCompta) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                            "               " & vbTab & "             )" & Environment.NewLine &
                            "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine &
                            Environment.NewLine &
                            "            INSERT INTO dbo.FAC_BORDEREAU" & Environment.NewLine &
                            "                   (AnneeCompta," & Environment.NewLine &
                            "                    NumOrdre," & Environment.NewLine &
                            "                    TypeBordereau," & Environment.NewLine &
                            "                    DtEmission," & Environment.NewLine &
                            "                    DtValidation," & Environment.NewLine &
                            "                    CdOrganisme," & Environment.NewLine &
                            "                    CdTypeCotisation," & Environment.NewLine &
                            "                    CdBordereauATM," & Environment.NewLine &
                            "                    ModeTri," & Environment.NewLine &
                            "                    DtEnvoiFichierCompta," & Environment.NewLine &
                            "                    UserEnvoiFichierCompta," & Environment.NewLine &
                            "                    MontantTotal," & Environment.NewLine &
                            "                    NbPaiements," & Environment.NewLine &
                            "                    NbTitresRenseignes," & Environment.NewLine &
                            "                    TitresCompletes)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@AnneeCompta," & Environment.NewLine &
                            "                    @NextNum + 1," & Environment.NewLine &
                            "                    @TypeBordereau," & Environment.NewLine &
                            "                    @DtEmission," & Environment.NewLine &
                            "                    @DtValidation," & Environment.NewLine &
                            "                    @CdOrganisme," & Environment.NewLine &
                            "                    @CdTypeCotisation," & Environment.NewLine &
                            "                    @CdBordereauATM," & Environment.NewLine &
                            "                    @ModeTri," & Environment.NewLine &
                            "                    @DtEnvoiFichierCompta," & Environment.NewLine &
                            "                    @UserEnvoiFichierCompta," & Environment.NewLine &
                            "                    @MontantTotal," & Environment.NewLine &
                            "                    @NbPaiements," & Environment.NewLine &
                            "                    @NbTitresRenseignes," & Environment.NewLine &
                            "                    @TitresCompletes);" & Environment.NewLine &
                            "            SET @IdBordereau = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_BORDEREAU" & Environment.NewLine &
                            "            SET AnneeCompta=@AnneeCompta," & Environment.NewLine &
                            "                TypeBordereau=@TypeBordereau," & Environment.NewLine &
                            "                DtEmission=@DtEmission," & Environment.NewLine &
                            "                DtValidation=@DtValidation," & Environment.NewLine &
                            "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
                            "                CdBordereauATM=@CdBordereauATM," & Environment.NewLine &
                            "                ModeTri=@ModeTri," & Environment.NewLine &
                            "                DtEnvoiFichierCompta=@DtEnvoiFichierCompta," & Environment.NewLine &
                            "                UserEnvoiFichierCompta=@UserEnvoiFichierCompta," & Environment.NewLine &
                            "                MontantTotal=@MontantTotal," & Environment.NewLine &
                            "                NbPaiements=@NbPaiements," & Environment.NewLine &
                            "                NbTitresRenseignes=@NbTitresRenseignes," & Environment.NewLine &
                            "                TitresCompletes=@TitresCompletes" & Environment.NewLine &
                            "            WHERE IdBordereau=@IdBordereau;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_BORDEREAU" & Environment.NewLine &
                            "            WHERE IdBordereau = @IdBordereau;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub


        ''' <summary>
        ''' Every date here comes from the caller, DtCreation included. Update mode rewrites all
        ''' columns except NumOrdre. A slip moved to another AnneeCompta or organisme therefore
        ''' keeps the number it got in its first year and code, and from then on that number counts
        ''' in MAX for its new group.
        ''' </summary>
        Private Sub MajBordereauATM()
            ' @CdOrganisme itself is not in the count; the new slip's organisme affects the result
            ' only through @CdComptabilite. An organisme whose CodeComptabilite in REF_ORGANISME
            ' differs from the code passed is numbered in the sequence of the code passed.
            EnqueueDropProcedure("dbo.sp_getmax_FAC_BORDEREAU_ATM", True)
            ' @NextNum is tinyint here, so the highest existing NumOrdre for one AnneeCompta and
            ' accounting code must be at most 255 for the assignment to succeed. The sum @NextNum
            ' + 1 is computed as int, so a MAX of 255 yields 256. Numbering starts at 1 when the
            ' year and code have no slip yet.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_BORDEREAU_ATM" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @CdComptabilite varchar(3)," & Environment.NewLine &
                            "       @IDBordereauATM int OUTPUT," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @AnneeCompta char(2)," & Environment.NewLine &
                            "       @DtCreation datetime," & Environment.NewLine &
                            "       @DtValidation datetime," & Environment.NewLine &
                            "       @Description varchar(255)," & Environment.NewLine &
                            "       @DtClotureCompte datetime" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     " & vbTab & vbTab & "DECLARE @NextNum tinyint;" & Environment.NewLine &
                            "     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(b.NumOrdre)" & Environment.NewLine &
                            "     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_BORDEREAU_ATM b" & Environment.NewLine &
                            "     " & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  INNER JOIN dbo.REF_ORGANISME o ON b.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                            "     " & vbTab & vbTab & vbTab & "              WHERE ((b.AnneeCompta=@AnneeCompta) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                            "               " & vbTab & "             )" & Environment.NewLine &
                            "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine &
                            Environment.NewLine &
                            "            INSERT INTO dbo.FAC_BORDEREAU_ATM" & Environment.NewLine &
                            "                   (CdOrganisme," & Environment.NewLine &
                            "                    AnneeCompta," & Environment.NewLine &
                            "                    NumOrdre," & Environment.NewLine &
                            "                    DtCreation," & Environment.NewLine &
                            "                    DtValidation," & Environment.NewLine &
                            "                    Description," & Environment.NewLine &
                            "                    DtClotureCompte)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CdOrganisme," & Environment.NewLine &
                            "                    @AnneeCompta," & Environment.NewLine &
                            "                    @NextNum + 1," & Environment.NewLine &
                            "                    @DtCreation," & Environment.NewLine &
                            "                    @DtValidation," & Environment.NewLine &
                            "                    @Description," & Environment.NewLine &
                            "                    @DtClotureCompte);" & Environment.NewLine &
                            "            SET @IDBordereauATM = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_BORDEREAU_ATM" & Environment.NewLine &
                            "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                AnneeCompta=@AnneeCompta," & Environment.NewLine &
                            "                DtCreation=@DtCreation," & Environment.NewLine &
                            "                DtValidation=@DtValidation," & Environment.NewLine &
                            "                Description=@Description," & Environment.NewLine &
                            "                DtClotureCompte=@DtClotureCompte" & Environment.NewLine &
                            "            WHERE IDBordereauATM=@IDBordereauATM;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_BORDEREAU_ATM" & Environment.NewLine &
                            "            WHERE IDBordereauATM = @IDBordereauATM;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub


        ''' <summary>
        ''' DtCreation is taken from the parameter rather than GETDATE(). Update mode leaves NumLot
        ''' as assigned on insert.
        ''' </summary>
        Private Sub MajLotCommande()
            ' The count filters on the table's own CdOrganisme, so lots of organismes missing from
            ' REF_ORGANISME still count. Suppose organisme A holds lots 1 to 6 for one Annee and
            ' organisme B holds none. B's first lot that year gets 1 and A's next gets 7, even if
            ' both share a CodeComptabilite.
            EnqueueDropProcedure("dbo.sp_getmax_FAC_CDE_LOTCOMMANDES", True)
            ' Unlike the other sequences, NumLot runs per Annee and CdOrganisme directly, with no
            ' join to REF_ORGANISME and no accounting code parameter. Two organismes with the same
            ' accounting code therefore each start at 1. @NextNum is smallint.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_CDE_LOTCOMMANDES" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdLotCommande int OUTPUT," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @Annee char(2)," & Environment.NewLine &
                            "       @CdCategoriePrestation varchar(5)," & Environment.NewLine &
                            "       @DtCreation datetime," & Environment.NewLine &
                            "       @RefExterne varchar(20)," & Environment.NewLine &
                            "       @Commentaire varchar(255)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     " & vbTab & vbTab & "DECLARE @NextNum smallint;" & Environment.NewLine &
                            "     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(NumLot)" & Environment.NewLine &
                            "     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_CDE_LOTCOMMANDES" & Environment.NewLine &
                            "     " & vbTab & vbTab & vbTab & "              WHERE ((Annee=@Annee) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine &
                            "               " & vbTab & "             )" & Environment.NewLine &
                            "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine &
                            Environment.NewLine &
                            "            INSERT INTO dbo.FAC_CDE_LOTCOMMANDES" & Environment.NewLine &
                            "                   (CdOrganisme," & Environment.NewLine &
                            "                    Annee," & Environment.NewLine &
                            "                    NumLot," & Environment.NewLine &
                            "                    CdCategoriePrestation," & Environment.NewLine &
                            "                    DtCreation," & Environment.NewLine &
                            "                    RefExterne," & Environment.NewLine &
                            "                    Commentaire)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CdOrganisme," & Environment.NewLine &
                            "                    @Annee," & Environment.NewLine &
                            "                    @NextNum + 1," & Environment.NewLine &
                            "                    @CdCategoriePrestation," & Environment.NewLine &
                            "                    @DtCreation," & Environment.NewLine &
                            "                    @RefExterne," & Environment.NewLine &
                            "                    @Commentaire);" & Environment.NewLine &
                            "            SET @IdLotCommande = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_CDE_LOTCOMMANDES" & Environment.NewLine &
                            "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                Annee=@Annee," & Environment.NewLine &
                            "                CdCategoriePrestation=@CdCategoriePrestation," & Environment.NewLine &
                            "                DtCreation=@DtCreation," & Environment.NewLine &
                            "                RefExterne=@RefExterne," & Environment.NewLine &
                            "                Commentaire=@Commentaire" & Environment.NewLine &
                            "            WHERE IdLotCommande=@IdLotCommande;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_CDE_LOTCOMMANDES" & Environment.NewLine &
                            "            WHERE IdLotCommande = @IdLotCommande;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub


        ''' <summary>
        ''' The insert takes DtCreation and DtCompta from the caller. The U branch writes every
        ''' column except NumDemande, so a request moved to another Annee or organisme keeps its old
        ''' number. This procedure stores NbFactures, NbTitresRenseignes and TitresCompletes as
        ''' passed and computes none of them.
        ''' </summary>
        Private Sub MajDemFact()
            ' Each insert recomputes MAX, so numbers are not reserved. If the request numbered 13
            ' is the highest and is deleted, the next insert for that year and code gets 13 again.
            ' Deleting number 7 out of 1 to 13 leaves a gap that the next insert does not fill,
            ' since it gets 14.
            EnqueueDropProcedure("dbo.sp_getmax_FAC_DEMANDE_FACTURATION", True)
            ' NumDemande runs per Annee and accounting code, found through REF_ORGANISME, starting
            ' at 1 when none exist: requests numbered up to 12 give 13. @NextNum is smallint.
            ' @CdComptabilite must be the code of @CdOrganisme, since only it decides which rows
            ' are counted.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @CdComptabilite varchar(3)," & Environment.NewLine &
                            "       @IdDemFact int OUTPUT," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @Annee char(2)," & Environment.NewLine &
                            "       @DtCreation datetime," & Environment.NewLine &
                            "       @DtCompta datetime," & Environment.NewLine &
                            "       @TypeFacture char(1)," & Environment.NewLine &
                            "       @DtEcheance datetime," & Environment.NewLine &
                            "       @DtReglement datetime," & Environment.NewLine &
                            "       @LibelleObjet varchar(100)," & Environment.NewLine &
                            "       @Observations varchar(255)," & Environment.NewLine &
                            "       @DtTransCompta datetime," & Environment.NewLine &
                            "       @ModeTransCompta varchar(1)," & Environment.NewLine &
                            "       @UserTransCompta varchar(50)," & Environment.NewLine &
                            "       @ModeRegroupementFact varchar(4)," & Environment.NewLine &
                            "       @NbFactures int," & Environment.NewLine &
                            "       @NbTitresRenseignes int," & Environment.NewLine &
                            "       @TitresCompletes bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     " & vbTab & vbTab & "DECLARE @NextNum smallint;" & Environment.NewLine &
                            "     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(df.NumDemande)" & Environment.NewLine &
                            "     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_DEMANDE_FACTURATION df" & Environment.NewLine &
                            "     " & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  INNER JOIN dbo.REF_ORGANISME o ON df.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                            "     " & vbTab & vbTab & vbTab & "              WHERE ((df.Annee=@Annee) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                            "               " & vbTab & "             )" & Environment.NewLine &
                            "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine &
                            Environment.NewLine &
                            "            INSERT INTO dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "                   (CdOrganisme," & Environment.NewLine &
                            "                    Annee," & Environment.NewLine &
                            "                    NumDemande," & Environment.NewLine &
                            "                    DtCreation," & Environment.NewLine &
                            "                    DtCompta," & Environment.NewLine &
                            "                    TypeFacture," & Environment.NewLine &
                            "                    DtEcheance," & Environment.NewLine &
                            "                    DtReglement," & Environment.NewLine &
                            "                    LibelleObjet," & Environment.NewLine &
                            "                    Observations," & Environment.NewLine &
                            "                    DtTransCompta," & Environment.NewLine &
                            "                    ModeTransCompta," & Environment.NewLine &
                            "                    UserTransCompta," & Environment.NewLine &
                            "                    ModeRegroupementFact," & Environment.NewLine &
                            "                    NbFactures," & Environment.NewLine &
                            "                    NbTitresRenseignes," & Environment.NewLine &
                            "                    TitresCompletes)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CdOrganisme," & Environment.NewLine &
                            "                    @Annee," & Environment.NewLine &
                            "                    @NextNum + 1," & Environment.NewLine &
                            "                    @DtCreation," & Environment.NewLine &
                            "                    @DtCompta," & Environment.NewLine &
                            "                    @TypeFacture," & Environment.NewLine &
                            "                    @DtEcheance," & Environment.NewLine &
                            "                    @DtReglement," & Environment.NewLine &
                            "                    @LibelleObjet," & Environment.NewLine &
                            "                    @Observations," & Environment.NewLine &
                            "                    @DtTransCompta," & Environment.NewLine &
                            "                    @ModeTransCompta," & Environment.NewLine &
                            "                    @UserTransCompta," & Environment.NewLine &
                            "                    @ModeRegroupementFact," & Environment.NewLine &
                            "                    @NbFactures," & Environment.NewLine &
                            "                    @NbTitresRenseignes," & Environment.NewLine &
                            "                    @TitresCompletes)" & Environment.NewLine &
                            "            SET @IdDemFact = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                Annee=@Annee," & Environment.NewLine &
                            "                DtCreation=@DtCreation," & Environment.NewLine &
                            "                DtCompta=@DtCompta," & Environment.NewLine &
                            "                TypeFacture=@TypeFacture," & Environment.NewLine &
                            "                DtEcheance=@DtEcheance," & Environment.NewLine &
                            "                DtReglement=@DtReglement," & Environment.NewLine &
                            "                LibelleObjet=@LibelleObjet," & Environment.NewLine &
                            "                Observations=@Observations," & Environment.NewLine &
                            "                DtTransCompta=@DtTransCompta," & Environment.NewLine &
                            "                ModeTransCompta=@ModeTransCompta," & Environment.NewLine &
                            "                UserTransCompta=@UserTransCompta," & Environment.NewLine &
                            "                ModeRegroupementFact=@ModeRegroupementFact," & Environment.NewLine &
                            "                NbFactures=@NbFactures," & Environment.NewLine &
                            "                NbTitresRenseignes=@NbTitresRenseignes," & Environment.NewLine &
                            "                TitresCompletes=@TitresCompletes" & Environment.NewLine &
                            "            WHERE IdDemFact=@IdDemFact;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "            WHERE IdDemFact = @IdDemFact;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub


        ''' <summary>
        ''' Update mode leaves NumLot unchanged. DtCreation and DtCompta are taken as given.
        ''' </summary>
        Private Sub MajLotPaiement()
            ' The join reads each stored batch's current organisme code, so moving an organisme to
            ' another CodeComptabilite in REF_ORGANISME carries its batches into that code's
            ' count. Say code X is at 4 and code Y at 9 for one CdAnnee. Once the organisme
            ' holding Y's batch 9 moves to X, X's next batch gets 10, and Y's next is the highest
            ' of its remaining batches plus one.
            EnqueueDropProcedure("dbo.sp_getmax_FAC_LOTPAIEMENTS", True)
            ' NumLot runs per CdAnnee and accounting code, found through REF_ORGANISME, starting
            ' at 1. @NextNum is smallint. The caller must pass the CodeComptabilite of
            ' @CdOrganisme for the count to cover the right rows.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_LOTPAIEMENTS" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @CdComptabilite varchar(3)," & Environment.NewLine &
                            "       @IdLotPaiements int OUTPUT," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdAnnee char(2)," & Environment.NewLine &
                            "       @DtCreation datetime," & Environment.NewLine &
                            "       @Commentaire varchar(255)," & Environment.NewLine &
                            "       @DtCompta datetime," & Environment.NewLine &
                            "       @Libelle varchar(100)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     " & vbTab & vbTab & "DECLARE @NextNum smallint;" & Environment.NewLine &
                            "     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(lp.NumLot)" & Environment.NewLine &
                            "     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_LOTPAIEMENTS lp" & Environment.NewLine &
                            "     " & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  INNER JOIN dbo.REF_ORGANISME o ON lp.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                            "     " & vbTab & vbTab & vbTab & "              WHERE ((lp.CdAnnee=@CdAnnee) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                            "               " & vbTab & "             )" & Environment.NewLine &
                            "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine &
                            Environment.NewLine &
                            "            INSERT INTO dbo.FAC_LOTPAIEMENTS" & Environment.NewLine &
                            "                   (CdOrganisme," & Environment.NewLine &
                            "                    CdAnnee," & Environment.NewLine &
                            "                    NumLot," & Environment.NewLine &
                            "                    DtCreation," & Environment.NewLine &
                            "                    Commentaire," & Environment.NewLine &
                            "                    DtCompta," & Environment.NewLine &
                            "                    Libelle)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CdOrganisme," & Environment.NewLine &
                            "                    @CdAnnee," & Environment.NewLine &
                            "                    @NextNum + 1," & Environment.NewLine &
                            "                    @DtCreation," & Environment.NewLine &
                            "                    @Commentaire," & Environment.NewLine &
                            "                    @DtCompta," & Environment.NewLine &
                            "                    @Libelle);" & Environment.NewLine &
                            "            SET @IdLotPaiements = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_LOTPAIEMENTS" & Environment.NewLine &
                            "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                CdAnnee=@CdAnnee," & Environment.NewLine &
                            "                DtCreation=@DtCreation," & Environment.NewLine &
                            "                Commentaire=@Commentaire," & Environment.NewLine &
                            "                DtCompta=@DtCompta," & Environment.NewLine &
                            "                Libelle=@Libelle" & Environment.NewLine &
                            "            WHERE IdLotPaiements=@IdLotPaiements;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_LOTPAIEMENTS" & Environment.NewLine &
                            "            WHERE IdLotPaiements = @IdLotPaiements;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub


        ''' <summary>
        ''' All dates come from the parameters. Update mode rewrites the organisme, year, dates and
        ''' description but never NumOrdre. A transfer moved to another year or code therefore keeps
        ''' the number it got where it was created.
        ''' </summary>
        Private Sub MajBordTransDetteATM()
            ' This sequence is separate from the one for FAC_BORDEREAU_ATM, even though both count
            ' NumOrdre by AnneeCompta and accounting code. A transfer and an ATM slip of the same
            ' year and code can therefore carry the same number. If ATM slips for one year and
            ' code reach 12 and transfers reach 3, the next transfer gets 4 and the next slip 13.
            EnqueueDropProcedure("dbo.sp_getmax_FAC_TRANSFERT_DETTE_ATM", True)
            ' @NextNum is tinyint, so the highest NumOrdre for one AnneeCompta and accounting code
            ' must not exceed 255. Numbering starts at 1 when none exist. NumOrdre is listed last
            ' in both the column list and the VALUES list, and the two lists must stay in the same
            ' order.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @CdComptabilite varchar(3)," & Environment.NewLine &
                            "       @IdTransfertDetteAtm int OUTPUT," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @AnneeCompta char(2)," & Environment.NewLine &
                            "       @DtCreation datetime," & Environment.NewLine &
                            "       @DtValidation datetime," & Environment.NewLine &
                            "       @Description varchar(255)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     " & vbTab & vbTab & "DECLARE @NextNum tinyint;" & Environment.NewLine &
                            "     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(b.NumOrdre)" & Environment.NewLine &
                            "     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_TRANSFERT_DETTE_ATM b" & Environment.NewLine &
                            "     " & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  INNER JOIN dbo.REF_ORGANISME o ON b.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                            "     " & vbTab & vbTab & vbTab & "              WHERE ((b.AnneeCompta=@AnneeCompta) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                            "               " & vbTab & "             )" & Environment.NewLine &
                            "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine &
                            Environment.NewLine &
                            "            INSERT INTO dbo.FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                            "                   (CdOrganisme," & Environment.NewLine &
                            "                    AnneeCompta," & Environment.NewLine &
                            "                    DtCreation," & Environment.NewLine &
                            "                    DtValidation," & Environment.NewLine &
                            "                    Description," & Environment.NewLine &
                            "                    NumOrdre)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CdOrganisme," & Environment.NewLine &
                            "                    @AnneeCompta," & Environment.NewLine &
                            "                    @DtCreation," & Environment.NewLine &
                            "                    @DtValidation," & Environment.NewLine &
                            "                    @Description," & Environment.NewLine &
                            "                    @NextNum + 1);" & Environment.NewLine &
                            "            SET @IdTransfertDetteAtm = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                            "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                AnneeCompta=@AnneeCompta," & Environment.NewLine &
                            "                DtCreation=@DtCreation," & Environment.NewLine &
                            "                DtValidation=@DtValidation," & Environment.NewLine &
                            "                Description=@Description" & Environment.NewLine &
                            "            WHERE IdTransfertDetteAtm=@IdTransfertDetteAtm;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_TRANSFERT_DETTE_ATM" & Environment.NewLine &
                            "            WHERE IdTransfertDetteAtm = @IdTransfertDetteAtm;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub

    End Class

End Namespace
