' Migrates the InterServices SQL Server schema from version 0 to version 1 by queuing SQL
' statements through the helpers inherited from BaseSqlServerUpdater. FillSqlCommands fixes the
' order. Table changes come first, which add columns, backfill them, tighten them to NOT NULL,
' rename columns and drop others. Primary keys and indexes follow, and foreign keys after that.
' Each later phase names columns by the spellings the earlier phase creates, and foreign keys
' point at the primary keys built just before them, so the phases cannot be reordered.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    Partial Friend NotInheritable Class Version0000To0001Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Hands the base class a fresh data worker and a checker, plus the version pair 0 and 1,
        ''' which matches the 0000-to-0001 transition in the class name.
        ''' </summary>
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 0, 1)
        End Sub

        ''' <summary>
        ''' The call order is the order statements are queued. Renames and new NOT NULL columns must
        ''' exist before the index phase references IdCommande, NumTiers or TypeTiers. Primary keys
        ''' must exist before the foreign keys that target them. Moving a phase earlier would make
        ''' its statements reference columns or keys that are not there yet.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            'Modifications de tables série InterServices
            ModifTablesInterServices()

            'Création des index série InterServices
            CreationIndexInterServices()

            'Création des cles étrangères série InterServices
            CreationCleEtrangereInterServices()

            'Création de vues
            CreationVues()

            'Création des procedures stockées
            CreationProcedureStockee()

            'Nettoyage des données
            NettoyageDonnees()
        End Sub

#Region "Modification des tables série InterServices"

        ''' <summary>
        ''' Within each table the steps run in a fixed order: add the column as NULL, fill it with a
        ''' constant, then alter it to NOT NULL. SQL Server refuses to add a NOT NULL column without
        ''' a default to a populated table. It also refuses ALTER COLUMN NOT NULL while any row
        ''' still holds NULL. Renames come after any UPDATE that still uses the old column name.
        ''' </summary>
        Private Sub ModifTablesInterServices()
            ' SectCL is added nullable and never backfilled, so existing orders keep NULL there.
            ' It is still indexed later as FAC_CDE_COMMANDE_idx5.
            Enqueue("ALTER TABLE dbo.FAC_CDE_COMMANDE ADD [TypeTiers] int NULL;")
            Enqueue("ALTER TABLE dbo.FAC_CDE_COMMANDE ADD [SectCL] varchar(3) NULL;")
            ' Every existing order gets TypeTiers 1, with no WHERE clause, so the NOT NULL change
            ' two statements later cannot fail on this column.
            Enqueue("UPDATE dbo.FAC_CDE_COMMANDE SET TypeTiers=1;")
            ' This remap uses the NumCheptel name, so it must run before the rename to NumTiers
            ' below. FAC_FACTURE gets the same remap, which keeps the tiers numbers on orders and
            ' invoices in step.
            Enqueue("UPDATE dbo.FAC_CDE_COMMANDE SET NumCheptel='68205007' WHERE NumCheptel='99000003';")
            ' After this, TypeTiers is NOT NULL and can lead the composite index TypeTiers,
            ' CpTiers, NumTiers built in the index phase.
            Enqueue("ALTER TABLE dbo.FAC_CDE_COMMANDE ALTER COLUMN [TypeTiers] int NOT NULL;")
            ' This is a case-only rename from IDCommande to IdCommande. The primary key and the
            ' foreign keys from FAC_CDE_ARTICLE and FAC_FACTURE later name the new spelling.
            EnqueueRenameField("dbo.FAC_CDE_COMMANDE.IDCommande", "IdCommande")
            EnqueueRenameField("dbo.FAC_CDE_COMMANDE.CpCheptel", "CpTiers")
            EnqueueRenameField("dbo.FAC_CDE_COMMANDE.NumCheptel", "NumTiers")

            ' The new spelling IdEditHisto is what the primary key and the FAC_EDI_HISTO_SUIVI
            ' foreign key target later.
            EnqueueRenameField("dbo.FAC_EDI_HISTO.IDEditHisto", "IdEditHisto")
            Enqueue("ALTER TABLE dbo.FAC_EDI_HISTO ADD [CpTiers] char(2) NULL;")
            Enqueue("ALTER TABLE dbo.FAC_EDI_HISTO ADD [TypeTiers] int NULL;")
            ' One UPDATE fills both new columns for all rows, so the two NOT NULL alterations that
            ' follow both succeed. For example, a row with NULL/NULL becomes 'FR'/1.
            Enqueue("UPDATE dbo.FAC_EDI_HISTO SET CpTiers='FR', TypeTiers=1;")
            Enqueue("ALTER TABLE dbo.FAC_EDI_HISTO ALTER COLUMN [CpTiers] char(2) NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_EDI_HISTO ALTER COLUMN [TypeTiers] int NOT NULL;")
            EnqueueRenameField("dbo.FAC_EDI_HISTO.Cheptel", "NumTiers")
            ' Drops a descriptive column from the edition history. The meaning of the fourth
            ' argument, False, is decided inside the base helper.
            EnqueueDropColumn("dbo", "FAC_EDI_HISTO", "LblTypeEdition", False)

            ' CdHistoEdit becomes CdEditHisto, which then serves as the first column of the
            ' composite primary key (CdEditHisto, Rang) and as the foreign key to
            ' FAC_EDI_HISTO.IdEditHisto.
            EnqueueRenameField("dbo.FAC_EDI_HISTO_SUIVI.CdHistoEdit", "CdEditHisto")
            EnqueueDropColumn("dbo", "FAC_EDI_HISTO_SUIVI", "LblRelance", False)
            EnqueueDropColumn("dbo", "FAC_EDI_HISTO_SUIVI", "LblSuivi", False)

            ' Same add, fill, NOT NULL sequence as FAC_EDI_HISTO. The unique index
            ' FAC_ADH_PREL_AUTO_uq later includes these columns.
            Enqueue("ALTER TABLE dbo.FAC_ADH_PREL_AUTO ADD [CpTiers] char(2) NULL;")
            Enqueue("ALTER TABLE dbo.FAC_ADH_PREL_AUTO ADD [TypeTiers] int NULL;")
            Enqueue("UPDATE dbo.FAC_ADH_PREL_AUTO SET CpTiers='FR', TypeTiers=1;")
            Enqueue("ALTER TABLE dbo.FAC_ADH_PREL_AUTO ALTER COLUMN [CpTiers] char(2) NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_ADH_PREL_AUTO ALTER COLUMN [TypeTiers] int NOT NULL;")
            ' The rename comes after the backfill, because the UPDATE above only touches the new
            ' columns. Either order would work here, but this keeps the tables consistent.
            EnqueueRenameField("dbo.FAC_ADH_PREL_AUTO.Cheptel", "NumTiers")

            EnqueueRenameField("dbo.FAC_ARTICLE.IDArticle", "IdArticle")
            EnqueueRenameField("dbo.FAC_BORDEREAU.IDBordereau", "IdBordereau")

            ' The rename comes first, while the NumCheptel remap and the later NumTiers rename
            ' still follow the add-fill-tighten pattern.
            EnqueueRenameField("dbo.FAC_FACTURE.IDFacture", "IdFacture")
            Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD [CpTiers] char(2) NULL;")
            Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD [TypeTiers] int NULL;")
            Enqueue("UPDATE dbo.FAC_FACTURE SET CpTiers='FR', TypeTiers=1;")
            ' Must come before the NumCheptel-to-NumTiers rename three lines below, because this
            ' statement names the old column.
            Enqueue("UPDATE dbo.FAC_FACTURE SET NumCheptel='68205007' WHERE NumCheptel='99000003';")
            Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN [CpTiers] char(2) NOT NULL;")
            Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN [TypeTiers] int NOT NULL;")
            EnqueueRenameField("dbo.FAC_FACTURE.NumCheptel", "NumTiers")

            EnqueueRenameField("dbo.FAC_PAIEMENT.IDPaiement", "IdPaiement")

            ' CdOrganisme later becomes the first column of the composite primary key
            ' (CdOrganisme, CdAnnee, NumVersion). SQL Server requires primary key columns to be
            ' NOT NULL, hence the tightening after the fill.
            Enqueue("ALTER TABLE dbo.FAC_VERSION_LISTE_COMPTA ADD [CdOrganisme] char(5) NULL;")
            ' Every existing row receives the same organisation code. The new primary key
            ' therefore succeeds only if existing (CdAnnee, NumVersion) pairs are already unique.
            ' The foreign key to REF_ORGANISME later needs that code to be a valid IdOrganisme.
            Enqueue("UPDATE dbo.FAC_VERSION_LISTE_COMPTA SET CdOrganisme='EDE67';")
            Enqueue("ALTER TABLE dbo.FAC_VERSION_LISTE_COMPTA ALTER COLUMN [CdOrganisme] char(5) NOT NULL;")

            EnqueueRenameField("dbo.FAC_EDI_TYPEEDITION.IDEdition", "IdEdition")
            EnqueueRenameField("dbo.FAC_CATEGORIE_ARTICLE.IDCategorie", "IdCategorie")
            EnqueueRenameField("dbo.FAC_REFERENCE_ARTICLES.IDReference", "IdReference")
            EnqueueRenameField("dbo.FAC_TARIF_ARTICLE.IDTarifArticle", "IdTarifArticle")

            ' IdOrganisme is the target of most foreign keys in this migration, so this rename
            ' must be queued before any of them.
            EnqueueRenameField("dbo.REF_ORGANISME.IDOrganisme", "IdOrganisme")

            ' Added nullable with no backfill, so existing TIERS rows keep NULL. The index phase
            ' later creates TIERS_idx8 on this column, which needs it to exist first.
            Enqueue("ALTER TABLE [dbo].[TIERS] ADD [CategorieCheptelBovin] varchar(4) NULL;")
        End Sub

#End Region

#Region "Création des index série InterServices"

        ''' <summary>
        ''' For each table the primary key is queued before its secondary indexes. Every key and
        ''' index passes PRIMARY as its last argument. Key column lists use the names produced by
        ''' ModifTablesInterServices, for example IdArticle rather than IDArticle.
        ''' </summary>
        Private Sub CreationIndexInterServices()
            ' Indexes for table FAC_CDE_ARTICLE
            EnqueueCreatePrimaryKey("dbo.FAC_CDE_ARTICLE", "FAC_CDE_ARTICLE_pk", "IdArticleCommande", "PRIMARY")
            ' Indexes the foreign-key columns CdCommande and CdTarifArticle, which match the two
            ' foreign keys FAC_CDE_ARTICLE declares later.
            EnqueueCreateIndex("dbo.FAC_CDE_ARTICLE", "FAC_CDE_ARTICLE_idx", "CdCommande", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_CDE_ARTICLE", "FAC_CDE_ARTICLE_idx2", "CdTarifArticle", "PRIMARY")

            ' Indexes for table FAC_CDE_COMMANDE
            EnqueueCreatePrimaryKey("dbo.FAC_CDE_COMMANDE", "FAC_CDE_COMMANDE_pk", "IdCommande", "PRIMARY")
            ' The column order TypeTiers, CpTiers, NumTiers puts TypeTiers, which is 1 for every
            ' migrated row, first. Lookups that also filter on CpTiers and NumTiers can still seek
            ' through all three columns.
            EnqueueCreateIndex("dbo.FAC_CDE_COMMANDE", "FAC_CDE_COMMANDE_idx", "TypeTiers, CpTiers, NumTiers", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_CDE_COMMANDE", "FAC_CDE_COMMANDE_idx2", "MoisCL", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_CDE_COMMANDE", "FAC_CDE_COMMANDE_idx3", "CdPrestation", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_CDE_COMMANDE", "FAC_CDE_COMMANDE_idx4", "CdOrganisme", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_CDE_COMMANDE", "FAC_CDE_COMMANDE_idx5", "SectCL", "PRIMARY")
            ' A unique index on (NumCommande, CdAnnee). Creation fails if existing orders repeat a
            ' number within the same year.
            EnqueueCreateUniqueIndex("dbo.FAC_CDE_COMMANDE", "FAC_CDE_COMMANDE_uq", "NumCommande, CdAnnee", "PRIMARY")

            ' Indexes for table FAC_CDE_LOTCOMMANDES
            EnqueueCreatePrimaryKey("dbo.FAC_CDE_LOTCOMMANDES", "FAC_CDE_LOTCOMMANDES_pk", "IdLotCommande", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_CDE_LOTCOMMANDES", "FAC_CDE_LOTCOMMANDES_idx", "CdCategoriePrestation", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_CDE_LOTCOMMANDES", "FAC_CDE_LOTCOMMANDES_idx2", "RefExterne", "PRIMARY")
            ' Enforces one lot number per organisation and year. Duplicated existing data would
            ' make this statement fail.
            EnqueueCreateUniqueIndex("dbo.FAC_CDE_LOTCOMMANDES", "FAC_CDE_LOTCOMMANDES_uq", "CdOrganisme, Annee, NumLot", "PRIMARY")

            ' Indexes for table FAC_EDI_HISTO
            EnqueueCreatePrimaryKey("dbo.FAC_EDI_HISTO", "FAC_EDI_HISTO_pk", "IdEditHisto", "PRIMARY")
            ' Unlike the FAC_CDE_COMMANDE and FAC_FACTURE tiers indexes, this one leads with
            ' CpTiers and ends with TypeTiers. Queries that filter only on TypeTiers cannot seek
            ' on it.
            EnqueueCreateIndex("dbo.FAC_EDI_HISTO", "FAC_EDI_HISTO_idx", "CpTiers, NumTiers, TypeTiers", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_EDI_HISTO", "FAC_EDI_HISTO_idx2", "CdEdition", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_EDI_HISTO", "FAC_EDI_HISTO_idx3", "TypeEdition", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_EDI_HISTO", "FAC_EDI_HISTO_idx4", "CdAnnee", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_EDI_HISTO", "FAC_EDI_HISTO_idx5", "CdOrganisme", "PRIMARY")
            ' A two-column index on the external link pair. The columns are not created in this
            ' migration and are assumed to exist already.
            EnqueueCreateIndex("dbo.FAC_EDI_HISTO", "FAC_EDI_HISTO_idx6", "ExtLinkID, ExtLinkType", "PRIMARY")

            ' Indexes for table FAC_EDI_HISTO_SUIVI
            EnqueueCreatePrimaryKey("dbo.FAC_EDI_HISTO_SUIVI", "FAC_EDI_HISTO_SUIVI_pk", "CdEditHisto, Rang", "PRIMARY")

            ' Indexes for table FAC_ADH_PREL_AUTO
            EnqueueCreatePrimaryKey("dbo.FAC_ADH_PREL_AUTO", "FAC_ADH_PREL_AUTO_pk", "IdAdhesion", "PRIMARY")
            ' All existing rows have TypeTiers 1 and CpTiers 'FR' after the backfill. Uniqueness
            ' therefore rests on NumTiers, CdOrganisme, CdCatPrest and DtDebutAutorisation. For
            ' example, two rows that agree on all four would make creation fail.
            EnqueueCreateUniqueIndex("dbo.FAC_ADH_PREL_AUTO", "FAC_ADH_PREL_AUTO_uq", "TypeTiers, CpTiers, NumTiers, CdOrganisme, CdCatPrest, DtDebutAutorisation", "PRIMARY")

            ' Indexes for table FAC_ARTICLE
            EnqueueCreatePrimaryKey("dbo.FAC_ARTICLE", "FAC_ARTICLE_pk", "IdArticle", "PRIMARY")
            ' Supports the CdFacture foreign key to FAC_FACTURE. That key cascades, so deleting an
            ' invoice looks up its articles by this column.
            EnqueueCreateIndex("dbo.FAC_ARTICLE", "FAC_ARTICLE_idx", "CdFacture", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_ARTICLE", "FAC_ARTICLE_idx2", "CdTarifArticle", "PRIMARY")

            ' Indexes for table FAC_BORDEREAU
            EnqueueCreatePrimaryKey("dbo.FAC_BORDEREAU", "FAC_BORDEREAU_pk", "IdBordereau", "PRIMARY")
            ' These two indexes match the FAC_BORDEREAU foreign keys to REF_ORGANISME and
            ' FAC_PRESTATIONS declared in the next phase.
            EnqueueCreateIndex("dbo.FAC_BORDEREAU", "FAC_BORDEREAU_idx", "CdOrganisme", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_BORDEREAU", "FAC_BORDEREAU_idx2", "CdPrestation", "PRIMARY")

            ' Indexes for table FAC_DEMANDE_FACTURATION
            EnqueueCreatePrimaryKey("dbo.FAC_DEMANDE_FACTURATION", "FAC_DEMANDE_FACTURATION_pk", "IdDemFact", "PRIMARY")
            ' Indexes both referencing columns of FAC_DEMANDE_FACTURATION, which point to
            ' REF_ORGANISME and FAC_COMPTES.
            EnqueueCreateIndex("dbo.FAC_DEMANDE_FACTURATION", "FAC_DEMANDE_FACTURATION_idx", "CdOrganisme", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_DEMANDE_FACTURATION", "FAC_DEMANDE_FACTURATION_idx2", "CdCompte", "PRIMARY")

            ' Indexes for table FAC_FACTURE
            EnqueueCreatePrimaryKey("dbo.FAC_FACTURE", "FAC_FACTURE_pk", "IdFacture", "PRIMARY")
            ' FAC_FACTURE gets one index per foreign-key column, CdOrganisme through
            ' CdLotPaiements. It also gets MoisCL and the tiers triple, which has the same column
            ' order as the FAC_CDE_COMMANDE index.
            EnqueueCreateIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx", "CdOrganisme", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx2", "CdCommande", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx3", "CdDemandeFact", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx4", "CdPrestation", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx5", "CdLotPaiements", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx6", "MoisCL", "PRIMARY")
            ' Relies on the CpTiers and TypeTiers columns added and tightened for FAC_FACTURE, and
            ' on the NumCheptel-to-NumTiers rename.
            EnqueueCreateIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx7", "TypeTiers, CpTiers, NumTiers", "PRIMARY")

            ' Indexes for table FAC_LOTPAIEMENTS
            EnqueueCreatePrimaryKey("dbo.FAC_LOTPAIEMENTS", "FAC_LOTPAIEMENTS_pk", "IdLotPaiements", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_LOTPAIEMENTS", "FAC_LOTPAIEMENTS_idx", "CdCompte", "PRIMARY")
            ' Lot numbers must be unique per organisation and year, the same shape as the
            ' FAC_CDE_LOTCOMMANDES unique index.
            EnqueueCreateUniqueIndex("dbo.FAC_LOTPAIEMENTS", "FAC_LOTPAIEMENTS_uq", "CdOrganisme, CdAnnee, NumLot", "PRIMARY")

            ' Indexes for table FAC_PAIEMENT
            EnqueueCreatePrimaryKey("dbo.FAC_PAIEMENT", "FAC_PAIEMENT_pk", "IdPaiement", "PRIMARY")
            ' These cover the two FAC_PAIEMENT foreign keys, to FAC_FACTURE and FAC_BORDEREAU.
            EnqueueCreateIndex("dbo.FAC_PAIEMENT", "FAC_PAIEMENT_idx", "CdFacture", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_PAIEMENT", "FAC_PAIEMENT_idx2", "CdBordereau", "PRIMARY")

            ' Indexes for table FAC_VERSION_LISTE_COMPTA
            EnqueueCreatePrimaryKey("dbo.FAC_VERSION_LISTE_COMPTA", "FAC_VERSION_LISTE_COMPTA_pk", "CdOrganisme, CdAnnee, NumVersion", "PRIMARY")

            ' Indexes for table FAC_EDI_TYPEEDITION
            EnqueueCreatePrimaryKey("dbo.FAC_EDI_TYPEEDITION", "FAC_EDI_TYPEEDITION_pk", "IdEdition", "PRIMARY")

            ' Indexes for table FAC_CATEGORIE_ARTICLE
            EnqueueCreatePrimaryKey("dbo.FAC_CATEGORIE_ARTICLE", "FAC_CATEGORIE_ARTICLE_pk", "IdCategorie, CdOrganisme", "PRIMARY")

            ' Indexes for table FAC_CATEGORIE_PRESTATIONS
            EnqueueCreatePrimaryKey("dbo.FAC_CATEGORIE_PRESTATIONS", "FAC_CATEGORIE_PRESTATIONS_pk", "IdCategorie, CdOrganisme", "PRIMARY")

            ' Indexes for table FAC_COMPTES
            EnqueueCreatePrimaryKey("dbo.FAC_COMPTES", "FAC_COMPTES_pk", "IdCompte", "PRIMARY")
            ' FAC_COMPTES is a target of keys from FAC_DEMANDE_FACTURATION, FAC_LOTPAIEMENTS and
            ' FAC_RATT_COMPTES through IdCompte. These secondary indexes serve lookups by number,
            ' analytic reference and organisation.
            EnqueueCreateIndex("dbo.FAC_COMPTES", "FAC_COMPTES_idx", "NumCompte", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_COMPTES", "FAC_COMPTES_idx2", "RefComptaAnalytique", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_COMPTES", "FAC_COMPTES_idx3", "CdOrganisme", "PRIMARY")

            ' Indexes for table FAC_PREL_AUTO_ECHEANCE
            EnqueueCreatePrimaryKey("dbo.FAC_PREL_AUTO_ECHEANCE", "FAC_PREL_AUTO_ECHEANCE_pk", "DtEchange, DtReglement", "PRIMARY")
            ' Built on the same two columns as the primary key just before it.
            EnqueueCreateUniqueIndex("dbo.FAC_PREL_AUTO_ECHEANCE", "FAC_PREL_AUTO_ECHEANCE_uq", "DtEchange, DtReglement", "PRIMARY")

            ' Indexes for table FAC_PRESTATIONS
            EnqueueCreatePrimaryKey("dbo.FAC_PRESTATIONS", "FAC_PRESTATIONS_pk", "IdPrestation", "PRIMARY")
            ' A prestation code is unique only within an organisation, so the same CodePrestation
            ' may appear under two CdOrganisme values.
            EnqueueCreateUniqueIndex("dbo.FAC_PRESTATIONS", "FAC_PRESTATIONS_uq", "CodePrestation, CdOrganisme", "PRIMARY")

            ' Indexes for table FAC_RATT_COMPTES
            EnqueueCreatePrimaryKey("dbo.FAC_RATT_COMPTES", "FAC_RATT_COMPTES_pk", "IdRattCompte", "PRIMARY")
            ' The FAC_RATT_COMPTES columns indexed here, CdCompte and CdPrestation, are the ones
            ' its two foreign keys use in the next phase.
            EnqueueCreateIndex("dbo.FAC_RATT_COMPTES", "FAC_RATT_COMPTES_idx", "CdCompte", "PRIMARY")
            EnqueueCreateIndex("dbo.FAC_RATT_COMPTES", "FAC_RATT_COMPTES_idx2", "CdPrestation", "PRIMARY")

            ' Indexes for table FAC_REFERENCE_ARTICLES
            EnqueueCreatePrimaryKey("dbo.FAC_REFERENCE_ARTICLES", "FAC_REFERENCE_ARTICLES_pk", "IdReference, CdCategorie, CdOrganisme", "PRIMARY")

            ' Indexes for table FAC_TARIF_ARTICLE
            EnqueueCreatePrimaryKey("dbo.FAC_TARIF_ARTICLE", "FAC_TARIF_ARTICLE_pk", "IdTarifArticle", "PRIMARY")

            ' Indexes for table REF_ORGANISME
            EnqueueCreatePrimaryKey("dbo.REF_ORGANISME", "REF_ORGANISME_pk", "IdOrganisme", "PRIMARY")

            ' Indexes for table REF_DIVERS
            EnqueueCreatePrimaryKey("dbo.REF_DIVERS", "REF_DIVERS_pk", "CodeRef, ValRef", "PRIMARY")

            ' Indexes for table TIERS
            EnqueueCreateIndex("dbo.TIERS", "TIERS_idx8", "CategorieCheptelBovin", "PRIMARY")
        End Sub

#End Region

#Region "Création des cles étrangères série InterServices"

        ''' <summary>
        ''' Every key here targets a primary key created in the index phase, which SQL Server
        ''' requires of referenced columns. Multi-column keys pair columns by position, for example
        ''' CdCategoriePrestation to IdCategorie and CdOrganisme to CdOrganisme. FAC_ARTICLE_fk is
        ''' the only key here passing CASCADE, while every other key passes NO ACTION twice.
        ''' FAC_TARIF_ARTICLE_fk matches the three-column primary key of FAC_REFERENCE_ARTICLES.
        ''' </summary>
        Private Sub CreationCleEtrangereInterServices()
            ' Foreign keys for table FAC_CDE_ARTICLE
            EnqueueCreateForeignKey("dbo.FAC_CDE_ARTICLE", "FAC_CDE_ARTICLE_fk", "CdCommande", "dbo.FAC_CDE_COMMANDE", "IdCommande", "NO ACTION", "NO ACTION")
            ' FAC_TARIF_ARTICLE.IdTarifArticle is referenced by both FAC_CDE_ARTICLE and
            ' FAC_ARTICLE, so tariff rows cannot be removed while order or invoice articles use
            ' them.
            EnqueueCreateForeignKey("dbo.FAC_CDE_ARTICLE", "FAC_CDE_ARTICLE_fk2", "CdTarifArticle", "dbo.FAC_TARIF_ARTICLE", "IdTarifArticle", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_CDE_COMMANDE
            EnqueueCreateForeignKey("dbo.FAC_CDE_COMMANDE", "FAC_CDE_COMMANDE_fk", "CdLotCommandes", "dbo.FAC_CDE_LOTCOMMANDES", "IdLotCommande", "NO ACTION", "NO ACTION")
            ' Every orders row now needs a CdOrganisme present in REF_ORGANISME.IdOrganisme, the
            ' column renamed from IDOrganisme in the first phase.
            EnqueueCreateForeignKey("dbo.FAC_CDE_COMMANDE", "FAC_CDE_COMMANDE_fk2", "CdOrganisme", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")
            EnqueueCreateForeignKey("dbo.FAC_CDE_COMMANDE", "FAC_CDE_COMMANDE_fk3", "CdPrestation", "dbo.FAC_PRESTATIONS", "IdPrestation", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_CDE_LOTCOMMANDES
            EnqueueCreateForeignKey("dbo.FAC_CDE_LOTCOMMANDES", "FAC_CDE_LOTCOMMANDES_fk", "CdOrganisme", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")
            ' A composite key: the pair (CdCategoriePrestation, CdOrganisme) must match the
            ' primary key (IdCategorie, CdOrganisme) of FAC_CATEGORIE_PRESTATIONS, so categories
            ' are scoped per organisation.
            EnqueueCreateForeignKey("dbo.FAC_CDE_LOTCOMMANDES", "FAC_CDE_LOTCOMMANDES_fk2", "CdCategoriePrestation, CdOrganisme", "dbo.FAC_CATEGORIE_PRESTATIONS", "IdCategorie, CdOrganisme", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_EDI_HISTO
            EnqueueCreateForeignKey("dbo.FAC_EDI_HISTO", "FAC_EDI_HISTO_fk", "CdOrganisme", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_EDI_HISTO_SUIVI
            EnqueueCreateForeignKey("dbo.FAC_EDI_HISTO_SUIVI", "FAC_EDI_HISTO_SUIVI_fk", "CdEditHisto", "dbo.FAC_EDI_HISTO", "IdEditHisto", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_ADH_PREL_AUTO
            EnqueueCreateForeignKey("dbo.FAC_ADH_PREL_AUTO", "FAC_ADH_PREL_AUTO_fk", "CdOrganisme", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")
            ' Here the category column is named CdCatPrest, but it pairs with IdCategorie exactly
            ' as in the FAC_CDE_LOTCOMMANDES key.
            EnqueueCreateForeignKey("dbo.FAC_ADH_PREL_AUTO", "FAC_ADH_PREL_AUTO_fk2", "CdCatPrest, CdOrganisme", "dbo.FAC_CATEGORIE_PRESTATIONS", "IdCategorie, CdOrganisme", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_ARTICLE
            EnqueueCreateForeignKey("dbo.FAC_ARTICLE", "FAC_ARTICLE_fk", "CdFacture", "dbo.FAC_FACTURE", "IdFacture", "CASCADE", "NO ACTION")
            ' With NO ACTION, a tariff row referenced by an invoice article blocks changes to that
            ' tariff's key.
            EnqueueCreateForeignKey("dbo.FAC_ARTICLE", "FAC_ARTICLE_fk2", "CdTarifArticle", "dbo.FAC_TARIF_ARTICLE", "IdTarifArticle", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_BORDEREAU
            EnqueueCreateForeignKey("dbo.FAC_BORDEREAU", "FAC_BORDEREAU_fk", "CdOrganisme", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")
            ' FAC_BORDEREAU.IdBordereau, renamed in the first phase, is itself the target of
            ' FAC_PAIEMENT_fk2 below.
            EnqueueCreateForeignKey("dbo.FAC_BORDEREAU", "FAC_BORDEREAU_fk2", "CdPrestation", "dbo.FAC_PRESTATIONS", "IdPrestation", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_DEMANDE_FACTURATION
            EnqueueCreateForeignKey("dbo.FAC_DEMANDE_FACTURATION", "FAC_DEMANDE_FACTURATION_fk", "CdOrganisme", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")
            ' The target is FAC_COMPTES.IdCompte, whose primary key was queued in the index phase.
            EnqueueCreateForeignKey("dbo.FAC_DEMANDE_FACTURATION", "FAC_DEMANDE_FACTURATION_fk2", "CdCompte", "dbo.FAC_COMPTES", "IdCompte", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_FACTURE
            EnqueueCreateForeignKey("dbo.FAC_FACTURE", "FAC_FACTURE_fk", "CdOrganisme", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")
            ' FAC_FACTURE has five outgoing keys. This one depends on the IdCommande rename and
            ' primary key of FAC_CDE_COMMANDE.
            EnqueueCreateForeignKey("dbo.FAC_FACTURE", "FAC_FACTURE_fk2", "CdCommande", "dbo.FAC_CDE_COMMANDE", "IdCommande", "NO ACTION", "NO ACTION")
            ' The target column IdDemFact is not renamed in this migration.
            EnqueueCreateForeignKey("dbo.FAC_FACTURE", "FAC_FACTURE_fk3", "CdDemandeFact", "dbo.FAC_DEMANDE_FACTURATION", "IdDemFact", "NO ACTION", "NO ACTION")
            EnqueueCreateForeignKey("dbo.FAC_FACTURE", "FAC_FACTURE_fk4", "CdPrestation", "dbo.FAC_PRESTATIONS", "IdPrestation", "NO ACTION", "NO ACTION")
            ' This links an invoice to its payment batch. FAC_LOTPAIEMENTS must therefore have its
            ' primary key before this statement runs, as it does in the index phase.
            EnqueueCreateForeignKey("dbo.FAC_FACTURE", "FAC_FACTURE_fk5", "CdLotPaiements", "dbo.FAC_LOTPAIEMENTS", "IdLotPaiements", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_LOTPAIEMENTS
            EnqueueCreateForeignKey("dbo.FAC_LOTPAIEMENTS", "FAC_LOTPAIEMENTS_fk", "CdOrganisme", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")
            ' Payment batches reference both the organisation and an account.
            EnqueueCreateForeignKey("dbo.FAC_LOTPAIEMENTS", "FAC_LOTPAIEMENTS_fk2", "CdCompte", "dbo.FAC_COMPTES", "IdCompte", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_PAIEMENT
            EnqueueCreateForeignKey("dbo.FAC_PAIEMENT", "FAC_PAIEMENT_fk", "CdFacture", "dbo.FAC_FACTURE", "IdFacture", "NO ACTION", "NO ACTION")
            ' Each payment references both an invoice and a bordereau. With NO ACTION on both,
            ' neither parent row can be removed while payments point to it.
            EnqueueCreateForeignKey("dbo.FAC_PAIEMENT", "FAC_PAIEMENT_fk2", "CdBordereau", "dbo.FAC_BORDEREAU", "IdBordereau", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_VERSION_LISTE_COMPTA
            EnqueueCreateForeignKey("dbo.FAC_VERSION_LISTE_COMPTA", "FAC_VERSION_LISTE_COMPTA_fk", "CdOrganisme", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_CATEGORIE_ARTICLE
            EnqueueCreateForeignKey("dbo.FAC_CATEGORIE_ARTICLE", "FAC_CATEGORIE_ARTICLE_fk", "CdOrganisme", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_CATEGORIE_PRESTATIONS
            EnqueueCreateForeignKey("dbo.FAC_CATEGORIE_PRESTATIONS", "FAC_CATEGORIE_PRESTATIONS_fk", "CdOrganisme", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_COMPTES
            EnqueueCreateForeignKey("dbo.FAC_COMPTES", "FAC_COMPTES_fk", "CdOrganisme", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_PRESTATIONS
            EnqueueCreateForeignKey("dbo.FAC_PRESTATIONS", "FAC_PRESTATIONS_fk", "CdOrganisme", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")
            ' Prestations belong to a category within the same organisation. CdOrganisme takes
            ' part in both this composite key and FAC_PRESTATIONS_fk.
            EnqueueCreateForeignKey("dbo.FAC_PRESTATIONS", "FAC_PRESTATIONS_fk2", "CdCategorie, CdOrganisme", "dbo.FAC_CATEGORIE_PRESTATIONS", "IdCategorie, CdOrganisme", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_RATT_COMPTES
            EnqueueCreateForeignKey("dbo.FAC_RATT_COMPTES", "FAC_RATT_COMPTES_fk", "CdCompte", "dbo.FAC_COMPTES", "IdCompte", "NO ACTION", "NO ACTION")
            ' With this key the migration ends. FAC_REFERENCE_ARTICLES and FAC_TARIF_ARTICLE form
            ' a chain of composite keys that carry CdOrganisme down from the article categories.
            EnqueueCreateForeignKey("dbo.FAC_RATT_COMPTES", "FAC_RATT_COMPTES_fk2", "CdPrestation", "dbo.FAC_PRESTATIONS", "IdPrestation", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_REFERENCE_ARTICLES
            EnqueueCreateForeignKey("dbo.FAC_REFERENCE_ARTICLES", "FAC_REFERENCE_ARTICLES_fk", "CdCategorie, CdOrganisme", "dbo.FAC_CATEGORIE_ARTICLE", "IdCategorie, CdOrganisme", "NO ACTION", "NO ACTION")

            ' Foreign keys for table FAC_TARIF_ARTICLE
            EnqueueCreateForeignKey("dbo.FAC_TARIF_ARTICLE", "FAC_TARIF_ARTICLE_fk", "CdReference, CdCategorie, CdOrganisme", "dbo.FAC_REFERENCE_ARTICLES", "IdReference, CdCategorie, CdOrganisme", "NO ACTION", "NO ACTION")
        End Sub

#End Region
    End Class

End Namespace
