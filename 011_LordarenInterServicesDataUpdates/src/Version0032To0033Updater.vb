Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.Core.Infos

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Moves the billing schema from version 32 to 33. Every change is queued as SQL text, and the
    ''' queue runs in the order it was filled. Several steps below depend on that order, so keep the
    ''' sequence when adding statements.
    ''' </summary>
    Friend NotInheritable Class Version0032To0033Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"

        ''' <summary>
        ''' Takes no arguments, so the updater is built the same way every time and everything it
        ''' does lives in the SQL queued by FillSqlCommands. That SQL assumes the version 32 shape
        ''' of the database. FAC_COMPL_COTISATION must still have AdhEstElevage, NbPages,
        ''' AvecIpgSurNbBovins and AvecForfaitIpg under those names, and must not yet have any of
        ''' the nine columns added in Maj_Cotisation. The procedure must also exist for ALTER
        ''' PROCEDURE. On a database in another shape, the first rename or ADD that meets a missing
        ''' or existing column fails.
        ''' </summary>
        Public Sub New()

            ' Passes the data worker and checker used by the base updater, then the schema version
            ' this updater starts from and the one it leaves the database at. These two numbers
            ' must stay in line with the class name.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 32, 33)

        End Sub

#End Region

#Region "Protected"

        ''' <summary>
        ''' The cotisation schema changes are queued before the reference rows. The REF_DIVERS
        ''' inserts at the end only add data and do not depend on the new columns or views.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' The schema work and the reference rows go into the same queue, so the call order
            ' here is the only thing that keeps them apart. The data rows can follow the views
            ' because schema binding blocks changes to the definition of a referenced table, not
            ' to its rows. REF_DIVERS can therefore take new rows while V_FAC_FACTURE is bound to
            ' it. The views evaluate their REF_DIVERS joins at query time, so the PG rows below
            ' take effect in V_FAC_FACTURE as soon as they are inserted, with no rebuild.
            Maj_Cotisation()

            ' Facture Libre
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('FASTAL','PG','Prestation gratuite',NULL);")
            ' V_FAC_FACTURE inner-joins Statut against both FASTAC and FASTAL. An invoice whose
            ' Statut is PG therefore shows in that view, and in the two views built on it, only
            ' when both this row and the FASTAL row above exist. Leaving out either one hides
            ' every such invoice.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('FASTAC','PG','Prestation gratuite',NULL);")
            ' FATYPA is not one of the four CodeRef values that V_FAC_FACTURE joins on (FATYFA,
            ' FAORIG, FASTAC, FASTAL). This row therefore changes nothing that any of the three
            ' views return, and it does not widen the TypeFacture filter on F and P in
            ' V_FAC_A_FACTURER. Ordre is NULL here, as in every insert in this method. The views
            ' carry Ordre inside their derived tables but never output or sort by it, so the NULL
            ' has no effect on them.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('FATYPA','X','Gratuit',NULL);")

            ' Paramètres de facturation
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COSELE','SQ','Moyenne Suivi APCA N-1',NULL);")
            ' The views look up REF_DIVERS by CodeRef and ValRef together, so the same ValRef SQ
            ' can sit under both COSELE and COMODE as separate rows.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','SQ','Moyenne Suivi APCA N-1',NULL);")
            ' SQAS, SQGD, SQFD and SQRE are separate ValRef values, not variants of SQ. A lookup
            ' written like the joins in this file, with = on ValRef rather than LIKE, matches the
            ' single SQ row for COMODE and never these four. Their LibRef texts share the same
            ' start and differ only inside the parentheses. LibRef is never used as a key, so
            ' near-identical labels do not affect any match.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','SQAS','Moyenne Suivi APCA N-1 (Part ASDA)',NULL);")
            ' Every ValRef in this COMODE block has four characters except SQ, which has two, so
            ' REF_DIVERS.ValRef must accept at least four. If ValRef is a fixed-width char column,
            ' SQ is stored padded with spaces. SQL Server ignores trailing spaces when comparing
            ' with =, so a lookup for 'SQ' still matches that row.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','SQGD','Moyenne Suivi APCA N-1 (Part GDS)',NULL);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','SQFD','Moyenne Suivi APCA N-1 (Part FDSEA)',NULL);")
            ' This label has 54 characters, the longest inserted by this updater, so
            ' REF_DIVERS.LibRef must hold at least that many. Under the default ANSI_WARNINGS
            ' setting, a value that is too long makes the INSERT fail rather than being cut short.
            ' The literal has no N prefix, so SQL Server reads it as varchar in the database's
            ' default code page. If LibRef uses a code page without é, the accent is replaced by a
            ' substitute character.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','SQRE','Moyenne Suivi APCA N-1 (si remise notif. électronique)',NULL);")
            ' Unlike the SQRE label just above, this label spells Electronique without an accent.
            ' Under an accent-sensitive collation, a LIKE search on LibRef written with one
            ' spelling misses the row that uses the other. Under an accent-insensitive collation,
            ' both rows match.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','FIEL','Nb fixe (Forfait Notification Electronique)',NULL);")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','FICP','Nb fixe (Cotisation Annuelle C.P.B)',NULL);")
            ' This is the last statement queued by the updater, so it runs after every view and
            ' after the ALTER PROCEDURE. None of those objects reads a COMODE row, so nothing
            ' created above depends on this block having run.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('COMODE','DOOC','Documents de circulation Ovins/Caprins',NULL);")

        End Sub

#End Region

#Region "Private"

        ''' <summary>
        ''' Reshapes FAC_COMPL_COTISATION and rebuilds everything bound to it, in this order: drop
        ''' views, rename and add columns, backfill, recreate views, alter the procedure. Each step
        ''' relies on the earlier ones having run.
        ''' </summary>
        Private Sub Maj_Cotisation()

            ' All three views are created WITH SCHEMABINDING. SQL Server refuses to rename or
            ' alter a column that a schema-bound view depends on, so the views must be gone before
            ' the sp_rename and ALTER COLUMN statements below.
            EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", True)
            ' Neither of the two dependent views references the other. V_FAC_A_FACTURER reads
            ' FAC_PRESTATIONS and V_FAC_FACTURE, while V_FAC_FACTURE_COTISATION reads
            ' V_FAC_FACTURE and FAC_COMPL_COTISATION. These first two drops can therefore swap
            ' places; only their position before the V_FAC_FACTURE drop is fixed. V_FAC_A_FACTURER
            ' selects no column of FAC_COMPL_COTISATION.
            EnqueueDropView("dbo.V_FAC_A_FACTURER", True)
            ' V_FAC_FACTURE_COTISATION and V_FAC_A_FACTURER are themselves schema-bound to
            ' V_FAC_FACTURE. They are dropped first because dropping V_FAC_FACTURE while they
            ' still exist fails.
            EnqueueDropView("dbo.V_FAC_FACTURE", True)

            ' The renames keep the stored data and only change the name. The three views and the
            ' procedure below use the new names, so these renames must run before them.
            Enqueue("EXEC sp_rename '[dbo].[FAC_COMPL_COTISATION].[AdhEstElevage]', 'AdhNotifElectronique', 'COLUMN'")
            ' The old name is given fully qualified, but the new name is given bare. sp_rename
            ' takes the second argument literally, so writing it with brackets or with a table
            ' prefix would make those characters part of the column's name. The 'COLUMN' argument
            ' is what makes sp_rename read the first argument as table.column rather than as an
            ' object name.
            Enqueue("EXEC sp_rename '[dbo].[FAC_COMPL_COTISATION].[NbPages]', 'NbPagesLivreBovin', 'COLUMN'")
            ' sp_rename fails if the source column does not exist or if the table already has a
            ' column with the target name. A database that has already passed through this updater
            ' therefore stops at the first rename, because AdhEstElevage is gone by then. A partly
            ' renamed table stops at whichever rename it already holds.
            Enqueue("EXEC sp_rename '[dbo].[FAC_COMPL_COTISATION].[AvecIpgSurNbBovins]', 'AvecNbBovins', 'COLUMN'")
            ' sp_rename changes only the column itself; it does not rewrite the text of views or
            ' procedures that name the old column. That is why Action_FAC_COMPL_COTISATION is
            ' rewritten further down with the new names, and why the three views are recreated
            ' from full column lists rather than left to follow the rename.
            Enqueue("EXEC sp_rename '[dbo].[FAC_COMPL_COTISATION].[AvecForfaitIpg]', 'AvecForfaitBovins', 'COLUMN'")

            ' decimal(6,2) holds four integer digits and two decimals, up to 9999.99; for example,
            ' 12.5 is stored as 12.50. The ALTER fails if any existing value needs more than four
            ' integer digits.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN NbBovins decimal(6,2) NULL;")
            ' The column is added as nullable with no default, so SQL Server only records it, and
            ' every existing row reads NULL until the UPDATE below. Its width of four matches
            ' @ModeNbBovins varchar(4) in the procedure. A longer argument passed from T-SQL is
            ' cut to four characters without an error, so 'LBXYZ' would be stored as 'LBXY'. The
            ' backfilled 'LB' fits with two characters to spare.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD ModeNbBovins varchar(4) NULL;")
            ' Only rows that already have a DtEditLivreBovin are marked 'LB'. All other existing
            ' rows, and new rows saved without a mode, keep NULL in ModeNbBovins.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET ModeNbBovins='LB' WHERE DtEditLivreBovin IS NOT NULL;")

            ' Each new flag goes through three steps: add it as nullable, set every row to 0, then
            ' make it NOT NULL. Adding a NOT NULL column without a default to a table that already
            ' holds rows fails, so it cannot be done in one step.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AvecAboNotifElec bit NULL;")
            ' The eight bit flags, from AvecAboNotifElec through AvecDocCircOC, are named again in
            ' seven places in this method. These are the backfill UPDATE, the NOT NULL ALTERs, the
            ' column list of V_FAC_FACTURE_COTISATION, and the procedure's parameter list, INSERT
            ' column list, VALUES list and UPDATE SET list. Adding or renaming a flag means
            ' editing each of them. Leaving a flag out of the backfill makes its NOT NULL ALTER
            ' fail. Leaving it out of the procedure's INSERT lists makes every 'I' call fail once
            ' the column is NOT NULL without a default.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD EstAboEstElevageBovin bit NULL;")
            ' The Bovin and Ovin variants of each subscription are independent columns, and
            ' nothing here ties them together. All four combinations of EstAboEstElevageBovin and
            ' EstAboEstElevageOvin can therefore be stored; the same holds for the two
            ' EstAboSiteNeutre flags.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD EstAboEstElevageOvin bit NULL;")
            ' A bit column stores 1 for any nonzero number and 0 for zero. Passing 5 through the
            ' procedure for one of these flags stores 1. The strings 'TRUE' and 'FALSE' also
            ' convert, to 1 and 0.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD EstAboSiteNeutreBovin bit NULL;")
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD EstAboSiteNeutreOvin bit NULL;")
            ' Adding a nullable column with no default only changes table metadata, so these ADDs
            ' stay quick however many rows FAC_COMPL_COTISATION holds. The cost of the three-step
            ' pattern falls on the backfill UPDATE and the NOT NULL ALTERs, which each touch every
            ' row.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD EstAboFTP bit NULL;")
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AvecAboCPB bit NULL;")
            ' The flag and its count are separate columns with no rule linking them. After this
            ' update a row can hold AvecDocCircOC = 0 together with NbDocCircOC NULL, or a count
            ' with the flag at 0. Code reading the count cannot rely on the flag to tell it
            ' whether the count is filled in.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AvecDocCircOC bit NULL;")
            ' NbDocCircOC is not part of the backfill and stays nullable, so existing rows read
            ' NULL here rather than 0.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD NbDocCircOC int NULL;")
            ' There is no WHERE clause, so every existing row gets 0 for all eight flags. This
            ' statement must cover exactly the columns made NOT NULL below; a column still NULL in
            ' any row makes its ALTER fail. On an empty table it changes nothing and the ALTERs
            ' still succeed.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecAboNotifElec=0, EstAboEstElevageBovin=0, EstAboEstElevageOvin=0, EstAboSiteNeutreBovin=0, EstAboSiteNeutreOvin=0, EstAboFTP=0, AvecAboCPB=0, AvecDocCircOC=0;")
            ' From here on, every insert or update must supply a value for each of these eight
            ' columns. A NULL passed through the procedure for any of them is rejected.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AvecAboNotifElec bit NOT NULL;")
            ' ALTER COLUMN must restate the full type, here bit, and the NOT NULL must stay
            ' written out. An ALTER COLUMN that names only the type takes its nullability from the
            ' session's ANSI null default settings, and under the usual settings the column
            ' becomes nullable again.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN EstAboEstElevageBovin bit NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN EstAboEstElevageOvin bit NOT NULL;")
            ' Changing a column to NOT NULL makes SQL Server read every row to check for NULLs,
            ' holding a schema modification lock on the table while it does. Each of the eight
            ' ALTERs is a separate pass over FAC_COMPL_COTISATION, and other sessions wait on the
            ' table during each one.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN EstAboSiteNeutreBovin bit NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN EstAboSiteNeutreOvin bit NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN EstAboFTP bit NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AvecAboCPB bit NOT NULL;")
            ' The eight NOT NULL changes do not depend on one another and may be reordered among
            ' themselves. They must all follow the backfill. Neither the views nor the procedure
            ' below need the columns to be NOT NULL, only to exist.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AvecDocCircOC bit NOT NULL;")

            ' Created first because the other two views select from it. SCHEMABINDING requires
            ' two-part dbo. names for every referenced object and an explicit column list instead
            ' of SELECT *. All joins are INNER: an invoice with no matching prestation, no
            ' organisme, or no REF_DIVERS row for its TypeFacture (FATYFA), OrigineCreation
            ' (FAORIG) or Statut (both FASTAC and FASTAL) is left out. Each CodeRef and ValRef
            ' pair used here must be unique in REF_DIVERS, or the invoice is returned once per
            ' matching row.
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
                            "         f.ResteAPayer" & Environment.NewLine &
                            "  FROM (((((dbo.FAC_FACTURE f" & Environment.NewLine &
                            "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FATYFA') AS RF_FATYFA ON f.TypeFacture = RF_FATYFA.ValRef)" & Environment.NewLine &
                            "  INNER JOIN dbo.FAC_PRESTATIONS p ON f.CdPrestation = p.IdPrestation)" & Environment.NewLine &
                            "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FAORIG') AS RF_FAORIG ON f.OrigineCreation = RF_FAORIG.ValRef)" & Environment.NewLine &
                            "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAC') AS RF_FASTAC ON f.Statut = RF_FASTAC.ValRef)" & Environment.NewLine &
                            "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAL') AS RF_FASTAL ON f.Statut = RF_FASTAL.ValRef)" & Environment.NewLine &
                            "  INNER JOIN dbo.REF_ORGANISME o ON f.CdOrganisme = o.IdOrganisme;")

            ' Lists invoices still open for billing. Both branches require TypeFacture F or P, no
            ' CdDemandeFact, Annule = 0 and TotalPaye = 0, so a single payment removes the invoice
            ' from the list. Invoices without a cotisation complement drop out once DtMiseEnFact
            ' is set. Cotisation invoices ignore DtMiseEnFact and stay listed until DtTitre is
            ' set. Because this view reads V_FAC_FACTURE, invoices filtered out by that view's
            ' joins never appear here either.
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

            ' The inner join on CdComplCotisation keeps only invoices linked to a
            ' FAC_COMPL_COTISATION row. The column list uses the renamed columns and the ones
            ' added above, so this view must be created after those steps; schema binding checks
            ' every column name at creation time.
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
                            "         c.NbDocCircOC" & Environment.NewLine &
                            "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
                            "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation;")

            ' ALTER requires the procedure to exist already. It must run after the renames and
            ' column additions because its INSERT and UPDATE name the new columns. The nine new
            ' parameters have no defaults, so every caller must now pass them or the call fails.
            ' @MODE selects the action: 'I' inserts and returns the new key in @IdComplCotisation
            ' through SCOPE_IDENTITY, which ignores identities created by triggers; 'U' overwrites
            ' every column of the row with that key, and a NULL argument clears the column; 'D'
            ' deletes that row. Any other @MODE does nothing and raises no error, and 'U' or 'D'
            ' on an unknown key affects no rows without any error. DtCreation is set by GETDATE()
            ' on insert and is never changed by 'U'. Parameter types mirror the columns; for
            ' example, @NbBovins is decimal(6,2) like the altered NbBovins column.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdComplCotisation int OUTPUT," & Environment.NewLine &
                            "       @CpTiers char(2)," & Environment.NewLine &
                            "       @NumTiers char(8)," & Environment.NewLine &
                            "       @TypeTiers int," & Environment.NewLine &
                            "       @CdAnnee char(2)," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdTypeCotisation int," & Environment.NewLine &
                            "       @TypeFacture char(1)," & Environment.NewLine &
                            "       @Commentaire varchar(255)," & Environment.NewLine &
                            "       @Categorie varchar(4)," & Environment.NewLine &
                            "       @AdhNotifElectronique bit," & Environment.NewLine &
                            "       @SectCL varchar(3)," & Environment.NewLine &
                            "       @DtEditLivreBovin datetime," & Environment.NewLine &
                            "       @NbBovins decimal(6,2)," & Environment.NewLine &
                            "       @NbPagesLivreBovin tinyint," & Environment.NewLine &
                            "       @NbMvtPapier int," & Environment.NewLine &
                            "       @NbMvtElectronique int," & Environment.NewLine &
                            "       @NbMvtIgnore int," & Environment.NewLine &
                            "       @AvecRemise bit," & Environment.NewLine &
                            "       @QuantiteRemise decimal(8,2)," & Environment.NewLine &
                            "       @AvecRemiseNotifElectronique bit," & Environment.NewLine &
                            "       @AvecPartASDA bit," & Environment.NewLine &
                            "       @AvecPartGDS bit," & Environment.NewLine &
                            "       @AvecPartFDSEA bit," & Environment.NewLine &
                            "       @AvecPartEDE bit," & Environment.NewLine &
                            "       @AvecPartCaisseSolidarite bit," & Environment.NewLine &
                            "       @AvecRemboursementN98 bit," & Environment.NewLine &
                            "       @NbTotalN98 decimal(3,0)," & Environment.NewLine &
                            "       @NbRemboursementN98 decimal(3,0)," & Environment.NewLine &
                            "       @AvecCvoBovins bit," & Environment.NewLine &
                            "       @UbeVache decimal(6,2)," & Environment.NewLine &
                            "       @UbeAutreBovins decimal(6,2)," & Environment.NewLine &
                            "       @AvecForfaitBovins bit," & Environment.NewLine &
                            "       @AvecNbBovins bit," & Environment.NewLine &
                            "       @AvecForfaitOC bit," & Environment.NewLine &
                            "       @AvecForfaitCvoOC bit," & Environment.NewLine &
                            "       @AvecCvoOvins bit," & Environment.NewLine &
                            "       @AvecCvoCaprins bit," & Environment.NewLine &
                            "       @AnneeRecensementOC varchar(4)," & Environment.NewLine &
                            "       @OvinsLaitReproducteurs decimal(4,0)," & Environment.NewLine &
                            "       @OvinsViandeReproducteurs decimal(4,0)," & Environment.NewLine &
                            "       @CaprinsLaitReproducteurs decimal(4,0)," & Environment.NewLine &
                            "       @CaprinsViandeReproducteurs decimal(4,0)," & Environment.NewLine &
                            "       @OvinsEngraissesAnneePassee decimal(4,0)," & Environment.NewLine &
                            "       @CaprinsEngraissesAnneePassee decimal(4,0)," & Environment.NewLine &
                            "       @DtValeur datetime," & Environment.NewLine &
                            "       @NumDetenteur varchar(12)," & Environment.NewLine &
                            "       @ModeNbBovins varchar(4)," & Environment.NewLine &
                            "       @AvecAboNotifElec bit," & Environment.NewLine &
                            "       @EstAboEstElevageBovin bit," & Environment.NewLine &
                            "       @EstAboEstElevageOvin bit," & Environment.NewLine &
                            "       @EstAboSiteNeutreBovin bit," & Environment.NewLine &
                            "       @EstAboSiteNeutreOvin bit," & Environment.NewLine &
                            "       @EstAboFTP bit," & Environment.NewLine &
                            "       @AvecAboCPB bit," & Environment.NewLine &
                            "       @AvecDocCircOC bit," & Environment.NewLine &
                            "       @NbDocCircOC int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                            "                   (CpTiers," & Environment.NewLine &
                            "                    NumTiers," & Environment.NewLine &
                            "                    TypeTiers," & Environment.NewLine &
                            "                    CdAnnee," & Environment.NewLine &
                            "                    CdOrganisme," & Environment.NewLine &
                            "                    CdTypeCotisation," & Environment.NewLine &
                            "                    TypeFacture," & Environment.NewLine &
                            "                    DtCreation," & Environment.NewLine &
                            "                    Commentaire," & Environment.NewLine &
                            "                    Categorie," & Environment.NewLine &
                            "                    AdhNotifElectronique," & Environment.NewLine &
                            "                    SectCL," & Environment.NewLine &
                            "                    DtEditLivreBovin," & Environment.NewLine &
                            "                    NbBovins," & Environment.NewLine &
                            "                    NbPagesLivreBovin," & Environment.NewLine &
                            "                    NbMvtPapier," & Environment.NewLine &
                            "                    NbMvtElectronique," & Environment.NewLine &
                            "                    NbMvtIgnore," & Environment.NewLine &
                            "                    AvecRemise," & Environment.NewLine &
                            "                    QuantiteRemise," & Environment.NewLine &
                            "                    AvecRemiseNotifElectronique," & Environment.NewLine &
                            "                    AvecPartASDA," & Environment.NewLine &
                            "                    AvecPartGDS," & Environment.NewLine &
                            "                    AvecPartFDSEA," & Environment.NewLine &
                            "                    AvecPartEDE," & Environment.NewLine &
                            "                    AvecPartCaisseSolidarite," & Environment.NewLine &
                            "                    AvecRemboursementN98," & Environment.NewLine &
                            "                    NbTotalN98," & Environment.NewLine &
                            "                    NbRemboursementN98," & Environment.NewLine &
                            "                    AvecCvoBovins," & Environment.NewLine &
                            "                    UbeVache," & Environment.NewLine &
                            "                    UbeAutreBovins," & Environment.NewLine &
                            "                    AvecForfaitBovins," & Environment.NewLine &
                            "                    AvecNbBovins," & Environment.NewLine &
                            "                    AvecForfaitOC," & Environment.NewLine &
                            "                    AvecForfaitCvoOC," & Environment.NewLine &
                            "                    AvecCvoOvins," & Environment.NewLine &
                            "                    AvecCvoCaprins," & Environment.NewLine &
                            "                    AnneeRecensementOC," & Environment.NewLine &
                            "                    OvinsLaitReproducteurs," & Environment.NewLine &
                            "                    OvinsViandeReproducteurs," & Environment.NewLine &
                            "                    CaprinsLaitReproducteurs," & Environment.NewLine &
                            "                    CaprinsViandeReproducteurs," & Environment.NewLine &
                            "                    OvinsEngraissesAnneePassee," & Environment.NewLine &
                            "                    CaprinsEngraissesAnneePassee," & Environment.NewLine &
                            "                    DtValeur," & Environment.NewLine &
                            "                    NumDetenteur," & Environment.NewLine &
                            "                    ModeNbBovins," & Environment.NewLine &
                            "                    AvecAboNotifElec," & Environment.NewLine &
                            "                    EstAboEstElevageBovin," & Environment.NewLine &
                            "                    EstAboEstElevageOvin," & Environment.NewLine &
                            "                    EstAboSiteNeutreBovin," & Environment.NewLine &
                            "                    EstAboSiteNeutreOvin," & Environment.NewLine &
                            "                    EstAboFTP," & Environment.NewLine &
                            "                    AvecAboCPB," & Environment.NewLine &
                            "                    AvecDocCircOC," & Environment.NewLine &
                            "                    NbDocCircOC)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CpTiers," & Environment.NewLine &
                            "                    @NumTiers," & Environment.NewLine &
                            "                    @TypeTiers," & Environment.NewLine &
                            "                    @CdAnnee," & Environment.NewLine &
                            "                    @CdOrganisme," & Environment.NewLine &
                            "                    @CdTypeCotisation," & Environment.NewLine &
                            "                    @TypeFacture," & Environment.NewLine &
                            "                    GETDATE()," & Environment.NewLine &
                            "                    @Commentaire," & Environment.NewLine &
                            "                    @Categorie," & Environment.NewLine &
                            "                    @AdhNotifElectronique," & Environment.NewLine &
                            "                    @SectCL," & Environment.NewLine &
                            "                    @DtEditLivreBovin," & Environment.NewLine &
                            "                    @NbBovins," & Environment.NewLine &
                            "                    @NbPagesLivreBovin," & Environment.NewLine &
                            "                    @NbMvtPapier," & Environment.NewLine &
                            "                    @NbMvtElectronique," & Environment.NewLine &
                            "                    @NbMvtIgnore," & Environment.NewLine &
                            "                    @AvecRemise," & Environment.NewLine &
                            "                    @QuantiteRemise," & Environment.NewLine &
                            "                    @AvecRemiseNotifElectronique," & Environment.NewLine &
                            "                    @AvecPartASDA," & Environment.NewLine &
                            "                    @AvecPartGDS," & Environment.NewLine &
                            "                    @AvecPartFDSEA," & Environment.NewLine &
                            "                    @AvecPartEDE," & Environment.NewLine &
                            "                    @AvecPartCaisseSolidarite," & Environment.NewLine &
                            "                    @AvecRemboursementN98," & Environment.NewLine &
                            "                    @NbTotalN98," & Environment.NewLine &
                            "                    @NbRemboursementN98," & Environment.NewLine &
                            "                    @AvecCvoBovins," & Environment.NewLine &
                            "                    @UbeVache," & Environment.NewLine &
                            "                    @UbeAutreBovins," & Environment.NewLine &
                            "                    @AvecForfaitBovins," & Environment.NewLine &
                            "                    @AvecNbBovins," & Environment.NewLine &
                            "                    @AvecForfaitOC," & Environment.NewLine &
                            "                    @AvecForfaitCvoOC," & Environment.NewLine &
                            "                    @AvecCvoOvins," & Environment.NewLine &
                            "                    @AvecCvoCaprins," & Environment.NewLine &
                            "                    @AnneeRecensementOC," & Environment.NewLine &
                            "                    @OvinsLaitReproducteurs," & Environment.NewLine &
                            "                    @OvinsViandeReproducteurs," & Environment.NewLine &
                            "                    @CaprinsLaitReproducteurs," & Environment.NewLine &
                            "                    @CaprinsViandeReproducteurs," & Environment.NewLine &
                            "                    @OvinsEngraissesAnneePassee," & Environment.NewLine &
                            "                    @CaprinsEngraissesAnneePassee," & Environment.NewLine &
                            "                    @DtValeur," & Environment.NewLine &
                            "                    @NumDetenteur," & Environment.NewLine &
                            "                    @ModeNbBovins," & Environment.NewLine &
                            "                    @AvecAboNotifElec," & Environment.NewLine &
                            "                    @EstAboEstElevageBovin," & Environment.NewLine &
                            "                    @EstAboEstElevageOvin," & Environment.NewLine &
                            "                    @EstAboSiteNeutreBovin," & Environment.NewLine &
                            "                    @EstAboSiteNeutreOvin," & Environment.NewLine &
                            "                    @EstAboFTP," & Environment.NewLine &
                            "                    @AvecAboCPB," & Environment.NewLine &
                            "                    @AvecDocCircOC," & Environment.NewLine &
                            "                    @NbDocCircOC);" & Environment.NewLine &
                            "            SET @IdComplCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                            "            SET CpTiers=@CpTiers," & Environment.NewLine &
                            "                NumTiers=@NumTiers," & Environment.NewLine &
                            "                TypeTiers=@TypeTiers," & Environment.NewLine &
                            "                CdAnnee=@CdAnnee," & Environment.NewLine &
                            "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
                            "                TypeFacture=@TypeFacture," & Environment.NewLine &
                            "                Commentaire=@Commentaire," & Environment.NewLine &
                            "                Categorie=@Categorie," & Environment.NewLine &
                            "                AdhNotifElectronique=@AdhNotifElectronique," & Environment.NewLine &
                            "                SectCL=@SectCL," & Environment.NewLine &
                            "                DtEditLivreBovin=@DtEditLivreBovin," & Environment.NewLine &
                            "                NbBovins=@NbBovins," & Environment.NewLine &
                            "                NbPagesLivreBovin=@NbPagesLivreBovin," & Environment.NewLine &
                            "                NbMvtPapier=@NbMvtPapier," & Environment.NewLine &
                            "                NbMvtElectronique=@NbMvtElectronique," & Environment.NewLine &
                            "                NbMvtIgnore=@NbMvtIgnore," & Environment.NewLine &
                            "                AvecRemise=@AvecRemise," & Environment.NewLine &
                            "                QuantiteRemise=@QuantiteRemise," & Environment.NewLine &
                            "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine &
                            "                AvecPartASDA=@AvecPartASDA," & Environment.NewLine &
                            "                AvecPartGDS=@AvecPartGDS," & Environment.NewLine &
                            "                AvecPartFDSEA=@AvecPartFDSEA," & Environment.NewLine &
                            "                AvecPartEDE=@AvecPartEDE," & Environment.NewLine &
                            "                AvecPartCaisseSolidarite=@AvecPartCaisseSolidarite," & Environment.NewLine &
                            "                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine &
                            "                NbTotalN98=@NbTotalN98," & Environment.NewLine &
                            "                NbRemboursementN98=@NbRemboursementN98," & Environment.NewLine &
                            "                AvecCvoBovins=@AvecCvoBovins," & Environment.NewLine &
                            "                UbeVache=@UbeVache," & Environment.NewLine &
                            "                UbeAutreBovins=@UbeAutreBovins," & Environment.NewLine &
                            "                AvecForfaitBovins=@AvecForfaitBovins," & Environment.NewLine &
                            "                AvecNbBovins=@AvecNbBovins," & Environment.NewLine &
                            "                AvecForfaitOC=@AvecForfaitOC," & Environment.NewLine &
                            "                AvecForfaitCvoOC=@AvecForfaitCvoOC," & Environment.NewLine &
                            "                AvecCvoOvins=@AvecCvoOvins," & Environment.NewLine &
                            "                AvecCvoCaprins=@AvecCvoCaprins," & Environment.NewLine &
                            "                AnneeRecensementOC=@AnneeRecensementOC," & Environment.NewLine &
                            "                OvinsLaitReproducteurs=@OvinsLaitReproducteurs," & Environment.NewLine &
                            "                OvinsViandeReproducteurs=@OvinsViandeReproducteurs," & Environment.NewLine &
                            "                CaprinsLaitReproducteurs=@CaprinsLaitReproducteurs," & Environment.NewLine &
                            "                CaprinsViandeReproducteurs=@CaprinsViandeReproducteurs," & Environment.NewLine &
                            "                OvinsEngraissesAnneePassee=@OvinsEngraissesAnneePassee," & Environment.NewLine &
                            "                CaprinsEngraissesAnneePassee=@CaprinsEngraissesAnneePassee," & Environment.NewLine &
                            "                DtValeur=@DtValeur," & Environment.NewLine &
                            "                NumDetenteur=@NumDetenteur," & Environment.NewLine &
                            "                ModeNbBovins=@ModeNbBovins," & Environment.NewLine &
                            "                AvecAboNotifElec=@AvecAboNotifElec," & Environment.NewLine &
                            "                EstAboEstElevageBovin=@EstAboEstElevageBovin," & Environment.NewLine &
                            "                EstAboEstElevageOvin=@EstAboEstElevageOvin," & Environment.NewLine &
                            "                EstAboSiteNeutreBovin=@EstAboSiteNeutreBovin," & Environment.NewLine &
                            "                EstAboSiteNeutreOvin=@EstAboSiteNeutreOvin," & Environment.NewLine &
                            "                EstAboFTP=@EstAboFTP," & Environment.NewLine &
                            "                AvecAboCPB=@AvecAboCPB," & Environment.NewLine &
                            "                AvecDocCircOC=@AvecDocCircOC," & Environment.NewLine &
                            "                NbDocCircOC=@NbDocCircOC" & Environment.NewLine &
                            "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                            "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

        End Sub

#End Region

    End Class

End Namespace
