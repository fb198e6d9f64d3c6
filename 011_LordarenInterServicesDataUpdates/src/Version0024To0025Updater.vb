' Upgrades a SQL Server billing database by enqueuing DDL and data statements that reshape its
' tables, views and stored procedures. FillSqlCommands is the single entry point. It drops the
' views over FAC_FACTURE, runs one private Maj_ routine per table family, then recreates the views
' and adds a last procedure that depends on the new columns. Each Maj_ routine adds a required
' column as NULL, fills the existing rows, then makes the column NOT NULL before rewriting the
' procedures that read or write it. Procedures and views created later name columns added by
' earlier steps, so the order of the calls carries the dependencies between them.
Imports System
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Sealed updater visible only inside its assembly. Its whole job is to build the statement list in
''' FillSqlCommands. Every other member is a private helper that only appends to that list through
''' the enqueue methods inherited from BaseSqlServerUpdater.
''' </summary>
Friend NotInheritable Class Version0024To0025Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Takes no arguments, so the updater can be created without any configuration; everything the
    ''' base needs is supplied in the MyBase.New call below.
    ''' </summary>
    Public Sub New()
        ' Hands the base a fresh worker from InterServicesDataWorker.NewInstance, a new
        ' InterServicesDataChecker, and the integers 24 and 25 in that order. In Visual Basic,
        ' MyBase.New must be the first statement of a derived constructor.
        MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 24, 25)
    End Sub

    ''' <summary>
    ''' Base override that builds the whole upgrade script. Each helper only enqueues statements, so
    ''' the order of the calls below is the order of the statements. Moving a call can break the
    ''' upgrade, because later steps create procedures and views that name columns added by earlier
    ''' steps.
    ''' </summary>
    Protected Overloads Overrides Sub FillSqlCommands()
        ' Runs first so no view over FAC_FACTURE stays in place while its columns change. A
        ' schema-bound view, like the ones CreateView builds, makes SQL Server refuse to drop or
        ' alter any column it references; Maj_FacFacture drops and re-adds Statut.
        SuppressView()
        ' Comes before the other table updates because it adds REF_ORGANISME.CodeComptabilite. The
        ' rewritten sp_getmax procedures for bordereaux, commandes, payment lots and billing
        ' requests join on that column. SQL Server checks column names against existing tables
        ' when a procedure is created or altered.
        Maj_Organisme()
        ' Widens TIERS.Detenteur to varchar(12) before Maj_AdhPrelAuto copies that column into its
        ' new varchar(12) NumDetenteur, so the copied values always fit.
        Maj_Tiers()
        ' Adds DtValeur, the new Statut and the amount and counter columns of FAC_FACTURE. It must
        ' precede Maj_Prestation, whose incoherence procedure reads FAC_FACTURE.DtValeur. It must
        ' also precede CreateView, whose views select Statut and the amounts.
        Maj_FacFacture()
        ' Depends on Maj_Tiers having already run, since it fills NumDetenteur from
        ' TIERS.Detenteur and indexes it alongside the tiers key columns.
        Maj_AdhPrelAuto()
        ' Renames FAC_BORDEREAU.Annee to AnneeCompta and rebuilds the bordereau view and
        ' procedures. Its sp_getmax procedure joins on the CodeComptabilite column added by
        ' Maj_Organisme.
        Maj_Bordereau()
        ' Adds FAC_CDE_COMMANDE.DtValeur. Maj_Prestation's sp_getIncoherent_FAC_PRESTATION reads
        ' that column, so this call has to come before it.
        Maj_Commande()
        ' Adds FAC_COMPL_COTISATION.DtValeur and the matching procedure parameter. CreateView
        ' later joins this table into V_FAC_FACTURE_COTISATION.
        Maj_Cotisation()
        ' Replaces the CdCompte link of FAC_LOTPAIEMENTS with a required Libelle. Lot numbering
        ' becomes scoped by the accounting code from Maj_Organisme.
        Maj_LotPaiement()
        ' Removes CdCompte from FAC_DEMANDE_FACTURATION and scopes its request numbering by
        ' accounting code, in the same way as for payment lots.
        Maj_DemandeFact()
        ' Moves the account link onto FAC_TARIF_ARTICLE by adding CdCompte there. The procedures
        ' rewritten by Maj_Compte count rows on that column, so this call must run first.
        Maj_TarifArticle()
        ' Rewrites the account usage and incoherence checks so they read
        ' FAC_TARIF_ARTICLE.CdCompte, added by the previous call.
        Maj_Compte()
        ' Gives FAC_PRESTATIONS a validity window. It needs DtValeur already present on commandes
        ' and invoices. It must precede CreateLastElements, which filters prestations on the new
        ' dates.
        Maj_Prestation()
        ' Removes FAC_RATT_COMPTES together with its procedures, keys and indexes, once the
        ' account link lives on tariff articles.
        Maj_RattCompte()
        ' Rekeys FAC_VERSION_LISTE_COMPTA by an identity column and ties each version to a
        ' cotisation type instead of a year code.
        Maj_VersionListeCompta()
        ' Recreates the FAC_FACTURE views only at this point, when every column they select and
        ' every REF_DIVERS row they join on exists.
        CreateView()
        ' Last, because its procedure reads V_FAC_A_FACTURER, created in CreateView, and the
        ' FAC_PRESTATIONS validity dates added by Maj_Prestation.
        CreateLastElements()
    End Sub

    ''' <summary>
    ''' Drops the views that sit on FAC_FACTURE. V_FAC_FACTURE_COTISATION and V_FAC_A_FACTURER, as
    ''' rebuilt in CreateView, select from V_FAC_FACTURE. SQL Server will not drop a view that a
    ''' schema-bound view still references, so the dependent views go first.
    ''' </summary>
    Private Sub SuppressView()
        EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", True)
        EnqueueDropView("dbo.V_FAC_A_FACTURER", True)
        ' V_FAC_FACTURE is dropped only after the two views that are rebuilt on top of it.
        EnqueueDropView("dbo.V_FAC_FACTURE", True)
        EnqueueDropView("dbo.V_FAC_FACTURE_BILAN", True)
    End Sub

    ''' <summary>
    ''' Reshapes FAC_FACTURE. The old Statut is replaced by a two-character code, and new columns
    ''' hold the value date, gross, discount and net amounts, paid and remaining totals, and
    ''' counters. Every required column is added nullable, filled for existing rows, then made NOT
    ''' NULL, because SQL Server rejects adding a NOT NULL column without a default to a table that
    ''' has rows. It then rewrites Action_FAC_FACTURE for the new columns, and creates a statistics
    ''' updater and two lookups of invoices not yet placed in a payment lot.
    ''' </summary>
    Private Sub Maj_FacFacture()
        ' The existing Statut is dropped before being re-added as varchar(2). Whatever it held is
        ' discarded, and every row restarts from the 'ND' code set by the UPDATE below.
        EnqueueDropColumn("dbo", "FAC_FACTURE", "Statut", False)
        ' DtValeur is filled from DtCreation a few statements down, so existing invoices keep
        ' their creation date as their value date.
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD DtValeur datetime NULL;")
        ' Statut is re-added under the same name after the drop above. Queries that name Statut
        ' keep resolving, but now against a two-character code.
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD Statut varchar(2) NULL;")
        ' decimal(8,2) allows six digits before the point, so each amount can reach at most
        ' 999999.99. A larger figure passed to the procedures below overflows and the statement
        ' fails.
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD BrutHT decimal(8,2) NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD BrutTVA decimal(8,2) NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD BrutTTC decimal(8,2) NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD RemiseHT decimal(8,2) NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD RemiseTVA decimal(8,2) NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD RemiseTTC decimal(8,2) NULL;")
        ' Net amounts are stored beside the gross and discount ones. Nothing in this schema
        ' computes one from the others; the values are whatever callers pass to Action_FAC_FACTURE
        ' or Action_FAC_FACTURE_MajStatistiques.
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD NetHT decimal(8,2) NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD NetTVA decimal(8,2) NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD NetTTC decimal(8,2) NULL;")
        ' V_FAC_A_FACTURER tests TotalPaye=0, so this column decides whether an invoice still
        ' counts as something to invoice.
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD TotalPaye decimal(8,2) NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD ResteAPayer decimal(8,2) NULL;")
        ' The counters are plain int and start at 0 for every existing invoice.
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD NbArticles int NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD NbPaiements int NULL;")
        ' DerniereDatePaiement is never made NOT NULL. It stays NULL for invoices with no recorded
        ' payment, including every row that existed before this update.
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD DerniereDatePaiement datetime NULL;")
        ' Must run after the ADD and before the ALTER COLUMN below; otherwise the NOT NULL change
        ' fails on rows still holding NULL.
        Enqueue("UPDATE dbo.FAC_FACTURE SET DtValeur=DtCreation;")
        ' One UPDATE seeds every statistics column: Statut 'ND' and zero for all amounts and
        ' counters. With TotalPaye at 0 on every existing row, each uncancelled invoice passes
        ' V_FAC_A_FACTURER's paid-amount test until real totals are written through
        ' Action_FAC_FACTURE_MajStatistiques.
        Enqueue("UPDATE dbo.FAC_FACTURE SET Statut='ND', BrutHT=0, BrutTVA=0, BrutTTC=0, " & _
                "RemiseHT=0, RemiseTVA=0, RemiseTTC=0, NetHT=0, NetTVA=0, NetTTC=0, TotalPaye=0, " & _
                "ResteAPayer=0, NbArticles=0, NbPaiements=0;")
        ' From here on, every new column except DerniereDatePaiement is NOT NULL. Callers of
        ' Action_FAC_FACTURE must pass non-null values for them, or the insert or update fails.
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN DtValeur datetime NOT NULL;")
        ' Statut becomes required. V_FAC_FACTURE also needs that code in both the FASTAC and
        ' FASTAL lists before it shows the invoice.
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN Statut varchar(2) NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN BrutHT decimal(8,2) NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN BrutTVA decimal(8,2) NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN BrutTTC decimal(8,2) NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN RemiseHT decimal(8,2) NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN RemiseTVA decimal(8,2) NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN RemiseTTC decimal(8,2) NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN NetHT decimal(8,2) NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN NetTVA decimal(8,2) NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN NetTTC decimal(8,2) NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN TotalPaye decimal(8,2) NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN ResteAPayer decimal(8,2) NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN NbArticles int NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN NbPaiements int NOT NULL;")
        ' Adds the 'ND' status under the two reference codes FASTAC and FASTAL. V_FAC_FACTURE
        ' inner joins FAC_FACTURE.Statut to both lists. An invoice whose status lacks a row in
        ' either list disappears from that view and from the views built on it, so each new status
        ' code needs both rows.
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','ND','[Non déterminé]');")
        ' The doubled single quote is the T-SQL escape for an apostrophe inside a string literal.
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','ND','[Le statut n''a pas été déterminé]');")
        ' Redefines the invoice procedure with the new columns as extra parameters that have no
        ' defaults, so every caller must supply all of them. @MODE 'I' inserts with DtCreation
        ' from GETDATE and returns the new key in @IdFacture through SCOPE_IDENTITY. 'U'
        ' overwrites every column except DtCreation, UserCreation and OrigineCreation for the
        ' given @IdFacture. 'D' deletes that row. Any other mode letter matches none of the
        ' branches and changes nothing.
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_FACTURE" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdFacture int OUTPUT," & Environment.NewLine &
                "       @TypeTiers int," & Environment.NewLine &
                "       @CpTiers char(2)," & Environment.NewLine &
                "       @NumTiers char(8)," & Environment.NewLine &
                "       @Annee char(2)," & Environment.NewLine &
                "       @NumOrdre smallint," & Environment.NewLine &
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
                "       @DerniereDatePaiement datetime" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            BEGIN" & Environment.NewLine &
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
                "                    DerniereDatePaiement)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@TypeTiers," & Environment.NewLine &
                "                    @CpTiers," & Environment.NewLine &
                "                    @NumTiers," & Environment.NewLine &
                "                    @Annee," & Environment.NewLine &
                "                    @NumOrdre," & Environment.NewLine &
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
                "                    @DerniereDatePaiement)" & Environment.NewLine &
                "            SET @IdFacture = SCOPE_IDENTITY();" & Environment.NewLine &
                "            END" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.FAC_FACTURE" & Environment.NewLine &
                "            SET TypeTiers=@TypeTiers," & Environment.NewLine &
                "                CpTiers=@CpTiers," & Environment.NewLine &
                "                NumTiers=@NumTiers," & Environment.NewLine &
                "                Annee=@Annee," & Environment.NewLine &
                "                NumOrdre=@NumOrdre," & Environment.NewLine &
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
                "                DerniereDatePaiement=@DerniereDatePaiement" & Environment.NewLine &
                "            WHERE IdFacture=@IdFacture;" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_FACTURE" & Environment.NewLine &
                "            WHERE IdFacture = @IdFacture;" & Environment.NewLine &
                Environment.NewLine &
                "END")
        ' Creates a narrower update that writes only Statut, the amounts, the counters and
        ' DerniereDatePaiement of one invoice. Computed figures can then be refreshed without
        ' passing the invoice's identity, address and link fields. An @IdFacture that matches no
        ' row updates nothing and raises no error.
        EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_FACTURE_MajStatistiques" & Environment.NewLine &
                "       @IdFacture int," & Environment.NewLine &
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
                "       @DerniereDatePaiement datetime" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     UPDATE dbo.FAC_FACTURE" & Environment.NewLine &
                "     SET Statut=@Statut," & Environment.NewLine &
                "         BrutHT=@BrutHT," & Environment.NewLine &
                "         BrutTVA=@BrutTVA," & Environment.NewLine &
                "         BrutTTC=@BrutTTC," & Environment.NewLine &
                "         RemiseHT=@RemiseHT," & Environment.NewLine &
                "         RemiseTVA=@RemiseTVA," & Environment.NewLine &
                "         RemiseTTC=@RemiseTTC," & Environment.NewLine &
                "         NetHT=@NetHT," & Environment.NewLine &
                "         NetTVA=@NetTVA," & Environment.NewLine &
                "         NetTTC=@NetTTC," & Environment.NewLine &
                "         TotalPaye=@TotalPaye," & Environment.NewLine &
                "         ResteAPayer=@ResteAPayer," & Environment.NewLine &
                "         NbArticles=@NbArticles," & Environment.NewLine &
                "         NbPaiements=@NbPaiements," & Environment.NewLine &
                "         DerniereDatePaiement=@DerniereDatePaiement" & Environment.NewLine &
                "     WHERE IdFacture=@IdFacture;" & Environment.NewLine &
                Environment.NewLine &
                "END")
        ' Lists invoices of one organisme and campaign that are outside any payment lot
        ' (CdLotPaiements NULL), not cancelled, and of TypeFacture 'R', limited to prestations of
        ' one category. The join to FAC_PRESTATIONS supplies the category. The organisme is tested
        ' on both the prestation and the invoice, so an invoice whose prestation belongs to
        ' another organisme is left out. The campaign is compared with the invoice's Annee, and
        ' results are sorted by NumTiers.
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_EnCoursForLotPaiements_CatPrest" & Environment.NewLine &
                "       @CdCampagne char(2)," & Environment.NewLine &
                "       @CdOrganisme char(5)," & Environment.NewLine &
                "       @CdCategorie varchar(5)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     SELECT f.*" & Environment.NewLine &
                "     FROM dbo.FAC_FACTURE f" & Environment.NewLine &
                "     INNER JOIN dbo.FAC_PRESTATIONS p" & Environment.NewLine &
                "     ON f.CdPrestation = p.IdPrestation" & Environment.NewLine &
                "     WHERE p.CdOrganisme=@CdOrganisme" & Environment.NewLine &
                "       AND p.CdCategorie=@CdCategorie" & Environment.NewLine &
                "       AND f.CdLotPaiements IS NULL" & Environment.NewLine &
                "       AND f.Annule=0" & Environment.NewLine &
                "       AND f.TypeFacture='R'" & Environment.NewLine &
                "       AND f.Annee=@CdCampagne" & Environment.NewLine &
                "       AND f.CdOrganisme=@CdOrganisme" & Environment.NewLine &
                "     ORDER BY f.NumTiers ASC;" & Environment.NewLine &
                Environment.NewLine &
                "END")
        ' Same selection as the category variant, but for a single prestation id, so no join is
        ' needed. Invoices already in a lot, cancelled invoices and types other than 'R' are
        ' skipped, and results come sorted by NumTiers.
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_EnCoursForLotPaiements_Prest" & Environment.NewLine &
                "       @CdPrestation int," & Environment.NewLine &
                "       @CdCampagne char(2)," & Environment.NewLine &
                "       @CdOrganisme char(5)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     SELECT f.*" & Environment.NewLine &
                "     FROM dbo.FAC_FACTURE f" & Environment.NewLine &
                "     WHERE f.CdPrestation=@CdPrestation" & Environment.NewLine &
                "       AND f.CdLotPaiements IS NULL" & Environment.NewLine &
                "       AND f.Annule=0" & Environment.NewLine &
                "       AND f.TypeFacture='R'" & Environment.NewLine &
                "       AND f.Annee=@CdCampagne" & Environment.NewLine &
                "       AND f.CdOrganisme=@CdOrganisme" & Environment.NewLine &
                "     ORDER BY f.NumTiers ASC;" & Environment.NewLine &
                Environment.NewLine &
                "END")
    End Sub

    ''' <summary>
    ''' Extends REF_ORGANISME with a postal identity, a validity window, two default interlocutor
    ''' links and an accounting code. It then creates REF_COMPTABILITE with its procedures and
    ''' reference rows, and finally rewrites four known organisme rows to point at their accounting
    ''' codes. The steps follow a fixed order: columns, indexes, foreign keys, procedures, the new
    ''' table and its key, then data. The accounting rows are inserted before any organisme refers
    ''' to them.
    ''' </summary>
    Private Sub Maj_Organisme()
        ' Denomination is seeded from LibelleLong so that the NOT NULL change two statements down
        ' succeeds on existing rows.
        Enqueue("ALTER TABLE dbo.REF_ORGANISME ADD Denomination varchar(100) NULL;")
        Enqueue("UPDATE dbo.REF_ORGANISME SET Denomination=LibelleLong;")
        ' Tightened right after the fill. An organisme with a NULL LibelleLong would still hold
        ' NULL here and make this step fail.
        Enqueue("ALTER TABLE dbo.REF_ORGANISME ALTER COLUMN Denomination varchar(100) NOT NULL;")
        ' Address and contact columns stay nullable. Existing rows keep NULL unless one of the
        ' final UPDATEs of this method sets them.
        Enqueue("ALTER TABLE dbo.REF_ORGANISME ADD Adresse1 varchar(100) NULL;")
        Enqueue("ALTER TABLE dbo.REF_ORGANISME ADD Adresse2 varchar(100) NULL;")
        Enqueue("ALTER TABLE dbo.REF_ORGANISME ADD CPostal varchar(5) NULL;")
        Enqueue("ALTER TABLE dbo.REF_ORGANISME ADD Ville varchar(50) NULL;")
        Enqueue("ALTER TABLE dbo.REF_ORGANISME ADD Telephone varchar(20) NULL;")
        Enqueue("ALTER TABLE dbo.REF_ORGANISME ADD Fax varchar(20) NULL;")
        Enqueue("ALTER TABLE dbo.REF_ORGANISME ADD Mail varchar(50) NULL;")
        ' Start of the validity window. It is required once filled; the end, added a few lines
        ' down, stays optional.
        Enqueue("ALTER TABLE dbo.REF_ORGANISME ADD DtDebValidite datetime NULL;")
        ' Existing organismes get a fixed early start date, so the activity-date procedures below
        ' treat them as valid for any realistic activity date.
        Enqueue("UPDATE dbo.REF_ORGANISME SET DtDebValidite='01/01/1950';")
        ' From here on, DtDebValidite is required on every organisme written through
        ' Action_REF_ORGANISME.
        Enqueue("ALTER TABLE dbo.REF_ORGANISME ALTER COLUMN DtDebValidite datetime NOT NULL;")
        ' DtFinValidite stays nullable. The activity procedures read NULL as still valid, with no
        ' end.
        Enqueue("ALTER TABLE dbo.REF_ORGANISME ADD DtFinValidite datetime NULL;")
        ' The interlocutor columns start NULL. The foreign keys created below accept NULL without
        ' needing a matching FAC_INTERLOCUTEUR row.
        Enqueue("ALTER TABLE dbo.REF_ORGANISME ADD InterlocuteurDefaut67 varchar(10) NULL;")
        Enqueue("ALTER TABLE dbo.REF_ORGANISME ADD InterlocuteurDefaut68 varchar(10) NULL;")
        ' CodeComptabilite starts NULL on every row. That is what lets REF_ORGANISME_fk be created
        ' later, before REF_COMPTABILITE has any rows.
        Enqueue("ALTER TABLE dbo.REF_ORGANISME ADD CodeComptabilite varchar(3) NULL;")
        '   On crée les indexs et clés étrangères desunes après les autres afin de ne pas se mélanger les pinceaux
        EnqueueCreateIndex("dbo.REF_ORGANISME", "REF_ORGANISME_idx", "CodeComptabilite", "PRIMARY")
        ' Each foreign key column gets its own index on the PRIMARY filegroup, told apart by a
        ' numeric suffix. SQL Server does not index foreign key columns by itself.
        EnqueueCreateIndex("dbo.REF_ORGANISME", "REF_ORGANISME_idx2", "InterlocuteurDefaut67", "PRIMARY")
        ' Same indexing for the second interlocutor column, which the second interlocutor foreign
        ' key also covers.
        EnqueueCreateIndex("dbo.REF_ORGANISME", "REF_ORGANISME_idx3", "InterlocuteurDefaut68", "PRIMARY")
        ' NO ACTION on delete and update means SQL Server refuses to delete or rekey a
        ' FAC_INTERLOCUTEUR row that an organisme still names.
        EnqueueCreateForeignKey("dbo.REF_ORGANISME", "REF_ORGANISME_fk2", "InterlocuteurDefaut67", "dbo.FAC_INTERLOCUTEUR", "IdInterlocuteur", "NO ACTION", "NO ACTION")
        ' The Action_REF_ORGANISME altered next takes every new column as a required parameter.
        ' Its 'I' branch inserts the caller's IdOrganisme as given, since that char(5) key is not
        ' generated. Its 'U' branch updates everything except the key. The first activity
        ' procedure keeps organismes whose window contains @DtActivite: the start is on or before
        ' it, and the end is NULL or strictly after it.
        EnqueueCreateForeignKey("dbo.REF_ORGANISME", "REF_ORGANISME_fk3", "InterlocuteurDefaut68", "dbo.FAC_INTERLOCUTEUR", "IdInterlocuteur", "NO ACTION", "NO ACTION")
        '   Modif de la procédure Action_REF_ORGANISME
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_REF_ORGANISME" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdOrganisme char(5)," & Environment.NewLine &
                "       @LibelleCourt varchar(10)," & Environment.NewLine &
                "       @LibelleLong varchar(100)," & Environment.NewLine &
                "       @EstExterne bit," & Environment.NewLine &
                "       @Denomination varchar(100)," & Environment.NewLine &
                "       @Adresse1 varchar(100)," & Environment.NewLine &
                "       @Adresse2 varchar(100)," & Environment.NewLine &
                "       @CPostal varchar(5)," & Environment.NewLine &
                "       @Ville varchar(50)," & Environment.NewLine &
                "       @Telephone varchar(20)," & Environment.NewLine &
                "       @Fax varchar(20)," & Environment.NewLine &
                "       @Mail varchar(50)," & Environment.NewLine &
                "       @DtDebValidite datetime," & Environment.NewLine &
                "       @DtFinValidite datetime," & Environment.NewLine &
                "       @InterlocuteurDefaut67 varchar(10)," & Environment.NewLine &
                "       @InterlocuteurDefaut68 varchar(10)," & Environment.NewLine &
                "       @CodeComptabilite varchar(3)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "     BEGIN" & Environment.NewLine &
                "            INSERT INTO dbo.REF_ORGANISME" & Environment.NewLine &
                "                   (IdOrganisme," & Environment.NewLine &
                "                    LibelleCourt," & Environment.NewLine &
                "                    LibelleLong," & Environment.NewLine &
                "                    EstExterne," & Environment.NewLine &
                "                    Denomination," & Environment.NewLine &
                "                    Adresse1," & Environment.NewLine &
                "                    Adresse2," & Environment.NewLine &
                "                    CPostal," & Environment.NewLine &
                "                    Ville," & Environment.NewLine &
                "                    Telephone," & Environment.NewLine &
                "                    Fax," & Environment.NewLine &
                "                    Mail," & Environment.NewLine &
                "                    DtDebValidite," & Environment.NewLine &
                "                    DtFinValidite," & Environment.NewLine &
                "                    InterlocuteurDefaut67," & Environment.NewLine &
                "                    InterlocuteurDefaut68," & Environment.NewLine &
                "                    CodeComptabilite)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@IdOrganisme," & Environment.NewLine &
                "                    @LibelleCourt," & Environment.NewLine &
                "                    @LibelleLong," & Environment.NewLine &
                "                    @EstExterne," & Environment.NewLine &
                "                    @Denomination," & Environment.NewLine &
                "                    @Adresse1," & Environment.NewLine &
                "                    @Adresse2," & Environment.NewLine &
                "                    @CPostal," & Environment.NewLine &
                "                    @Ville," & Environment.NewLine &
                "                    @Telephone," & Environment.NewLine &
                "                    @Fax," & Environment.NewLine &
                "                    @Mail," & Environment.NewLine &
                "                    @DtDebValidite," & Environment.NewLine &
                "                    @DtFinValidite," & Environment.NewLine &
                "                    @InterlocuteurDefaut67," & Environment.NewLine &
                "                    @InterlocuteurDefaut68," & Environment.NewLine &
                "                    @CodeComptabilite);" & Environment.NewLine &
                "     END" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.REF_ORGANISME" & Environment.NewLine &
                "            SET LibelleCourt=@LibelleCourt," & Environment.NewLine &
                "                LibelleLong=@LibelleLong," & Environment.NewLine &
                "                EstExterne=@EstExterne," & Environment.NewLine &
                "                Denomination=@Denomination," & Environment.NewLine &
                "                Adresse1=@Adresse1," & Environment.NewLine &
                "                Adresse2=@Adresse2," & Environment.NewLine &
                "                CPostal=@CPostal," & Environment.NewLine &
                "                Ville=@Ville," & Environment.NewLine &
                "                Telephone=@Telephone," & Environment.NewLine &
                "                Fax=@Fax," & Environment.NewLine &
                "                Mail=@Mail," & Environment.NewLine &
                "                DtDebValidite=@DtDebValidite," & Environment.NewLine &
                "                DtFinValidite=@DtFinValidite," & Environment.NewLine &
                "                InterlocuteurDefaut67=@InterlocuteurDefaut67," & Environment.NewLine &
                "                InterlocuteurDefaut68=@InterlocuteurDefaut68," & Environment.NewLine &
                "                CodeComptabilite=@CodeComptabilite" & Environment.NewLine &
                "            WHERE IDOrganisme=@IDOrganisme;" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.REF_ORGANISME" & Environment.NewLine &
                "            WHERE IdOrganisme = @IdOrganisme;" & Environment.NewLine &
                Environment.NewLine &
                "END")
        '   On créé les procédures pour le DatasourceView
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_REF_ORGANISME_DtActivite" & Environment.NewLine &
                "       @DtActivite datetime" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "  SELECT *" & Environment.NewLine &
                "  FROM dbo.REF_ORGANISME" & Environment.NewLine &
                "  WHERE ((DtDebValidite<=@DtActivite) AND ((DtFinValidite IS NULL) OR (DtFinValidite>@DtActivite)))" & Environment.NewLine &
                "  ORDER BY IdOrganisme ASC" & Environment.NewLine &
                "END")
        ' Same half-open validity test as the plain activity lookup, plus EstExterne<=@EstExterne
        ' on bit values. Passing 0 keeps only organismes with EstExterne 0; passing 1 keeps both
        ' kinds. An organisme whose DtFinValidite equals @DtActivite is excluded, because the end
        ' bound is strict.
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_REF_ORGANISME_DtActiviteWithExterne" & Environment.NewLine &
                "       @DtActivite datetime," & Environment.NewLine &
                "       @EstExterne bit" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "  SELECT *" & Environment.NewLine &
                "  FROM dbo.REF_ORGANISME" & Environment.NewLine &
                "  WHERE ((DtDebValidite<=@DtActivite) AND ((DtFinValidite IS NULL) OR (DtFinValidite>@DtActivite)))" & Environment.NewLine &
                "    AND (EstExterne<=@EstExterne)" & Environment.NewLine &
                "  ORDER BY IdOrganisme ASC" & Environment.NewLine &
                "END")
        '   On créé la nouvelle table REF_COMPTABILITE, son PK, son FK avec ORGANISME sur IdComptabilite
        EnqueueWithInfo("CREATE TABLE [dbo].[REF_COMPTABILITE] (" & Environment.NewLine &
                "  [IdComptabilite] varchar(3) NOT NULL," & Environment.NewLine &
                "  [Libelle] varchar(100) NOT NULL," & Environment.NewLine &
                "  [CodeLogiciel] varchar(4) NOT NULL," & Environment.NewLine &
                "  [NumEmetteurPrelAuto] varchar(6) NULL" & Environment.NewLine &
                ")")
        ' The primary key on IdComptabilite must exist before REF_ORGANISME_fk, since a foreign
        ' key can only reference a primary key or a unique constraint.
        EnqueueCreatePrimaryKey("dbo.REF_COMPTABILITE", "REF_COMPTABILITE_pk", "IdComptabilite", "PRIMARY")
        ' Created while every CodeComptabilite is still NULL, so the check passes on existing
        ' rows. From now on an organisme can only carry a code that exists in REF_COMPTABILITE,
        ' and deleting a referenced accounting row is refused. The procedures that follow give
        ' REF_COMPTABILITE an Action procedure, a single-row get and a sorted collection get. The
        ' 'U' branch never changes IdComptabilite.
        EnqueueCreateForeignKey("dbo.REF_ORGANISME", "REF_ORGANISME_fk", "CodeComptabilite", "dbo.REF_COMPTABILITE", "IdComptabilite", "NO ACTION", "NO ACTION")
        '   On créé la procédure Action pour REF_COMPTABILITE
        EnqueueWithInfo("CREATE PROCEDURE dbo.Action_REF_COMPTABILITE" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdComptabilite varchar(3)," & Environment.NewLine &
                "       @Libelle varchar(100)," & Environment.NewLine &
                "       @CodeLogiciel varchar(4)," & Environment.NewLine &
                "       @NumEmetteurPrelAuto varchar(6)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "     BEGIN" & Environment.NewLine &
                "            INSERT INTO dbo.REF_COMPTABILITE" & Environment.NewLine &
                "                   (IdComptabilite," & Environment.NewLine &
                "                    Libelle," & Environment.NewLine &
                "                    CodeLogiciel," & Environment.NewLine &
                "                    NumEmetteurPrelAuto)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@IdComptabilite," & Environment.NewLine &
                "                    @Libelle," & Environment.NewLine &
                "                    @CodeLogiciel," & Environment.NewLine &
                "                    @NumEmetteurPrelAuto);" & Environment.NewLine &
                "     END" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.REF_COMPTABILITE" & Environment.NewLine &
                "            SET CodeLogiciel=@CodeLogiciel," & Environment.NewLine &
                "                Libelle=@Libelle," & Environment.NewLine &
                "                NumEmetteurPrelAuto=@NumEmetteurPrelAuto" & Environment.NewLine &
                "            WHERE IdComptabilite=@IdComptabilite;" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.REF_COMPTABILITE" & Environment.NewLine &
                "            WHERE IdComptabilite = @IdComptabilite;" & Environment.NewLine &
                Environment.NewLine &
                "END")
        '   On créé la procédure pour récupérer l'enregistrement REF_COMPTABILITE
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_REF_COMPTABILITE" & Environment.NewLine &
                "       @IdComptabilite varchar(3)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "  SELECT *" & Environment.NewLine &
                "  FROM dbo.REF_COMPTABILITE" & Environment.NewLine &
                "  WHERE IdComptabilite=@IdComptabilite" & Environment.NewLine &
                "END")
        '   On créé la procédure qui va récupérer la collection REF_COMPTABILITE
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_REF_COMPTABILITE" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "  SELECT *" & Environment.NewLine &
                "  FROM dbo.REF_COMPTABILITE" & Environment.NewLine &
                "  ORDER BY IdComptabilite ASC" & Environment.NewLine &
                "END")
        '   On créé des enregistrements REF_DIVERS pour les logiciels comptables...
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('LCOMPT','GDS','Logiciel GDS',NULL);")
        ' The two LCOMPT reference values are the same strings used as CodeLogiciel in the
        ' REF_COMPTABILITE rows below. No constraint enforces that link, so a new software code
        ' needs both a reference row and rows using the same CodeLogiciel text.
        Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('LCOMPT','MUSE','Logiciel MUSE',NULL);")
        '   On créé les enregistrements pour les comptables qui nous interessent...6 enregistrements dans REF_COMPTABILITE
        Enqueue("INSERT INTO dbo.REF_COMPTABILITE (IdComptabilite, Libelle, CodeLogiciel, NumEmetteurPrelAuto) VALUES ('CAB','Office Rural Nord','MUSE',NULL);")
        ' Six accounting rows are inserted, three per software code. Their ids are the only values
        ' the organisme updates below can use without violating REF_ORGANISME_fk.
        Enqueue("INSERT INTO dbo.REF_COMPTABILITE (IdComptabilite, Libelle, CodeLogiciel, NumEmetteurPrelAuto) VALUES ('CAH','Office Rural Sud','MUSE',NULL);")
        Enqueue("INSERT INTO dbo.REF_COMPTABILITE (IdComptabilite, Libelle, CodeLogiciel, NumEmetteurPrelAuto) VALUES ('CRA','Office Rural Central','MUSE',NULL);")
        Enqueue("INSERT INTO dbo.REF_COMPTABILITE (IdComptabilite, Libelle, CodeLogiciel, NumEmetteurPrelAuto) VALUES ('GDB','Union Vétérinaire Nord','GDS',NULL);")
        Enqueue("INSERT INTO dbo.REF_COMPTABILITE (IdComptabilite, Libelle, CodeLogiciel, NumEmetteurPrelAuto) VALUES ('GDH','Union Vétérinaire Sud','GDS',NULL);")
        Enqueue("INSERT INTO dbo.REF_COMPTABILITE (IdComptabilite, Libelle, CodeLogiciel, NumEmetteurPrelAuto) VALUES ('GDS','Union Vétérinaire Centrale','GDS',NULL);")
        '   On met à jour les enregistrements REF_ORGANISME dans leur configuration post MAJ pour cette version
        Enqueue("UPDATE dbo.REF_ORGANISME SET LibelleCourt='CRA Elev.', LibelleLong='Office Rural Central - Service Elevage', Denomination='Office Rural Central - Service Elevage', Adresse1='1, allée Exemple', Adresse2='2, rue Exemple - BP 00001', CPostal='99001', Ville='VILLE-EXEMPLE CEDEX', Telephone='00.00.00.00.01', Fax='00.00.00.00.02', Mail='elevage@office-rural.example', DtDebValidite='01/01/2009', DtFinValidite=NULL, CodeComptabilite='CRA' WHERE IdOrganisme='CRAEL';")
        ' Each organisme update sets all the new columns at once and names an accounting code
        ' taken from the rows inserted just above. Organismes not named in these updates keep a
        ' NULL CodeComptabilite. Since NULL never equals a parameter, the accounting-scoped
        ' numbering procedures never count their rows.
        Enqueue("UPDATE dbo.REF_ORGANISME SET LibelleCourt='Elevage 67', LibelleLong='Office Rural Nord - Service Elevage', Denomination='Office Rural Nord - Service Elevage', Adresse1='1, allée Exemple', Adresse2='2, rue Exemple - BP 00001', CPostal='99001', Ville='VILLE-EXEMPLE CEDEX', Telephone='00.00.00.00.01', Fax='00.00.00.00.02', Mail='elevage@office-rural.example', DtDebValidite='01/01/1950', DtFinValidite=NULL, CodeComptabilite='CAB' WHERE IdOrganisme='EDE67';")
        ' An update whose IdOrganisme matches no row changes nothing and raises no error. The
        ' explicit NULLs clear any contact values the row held before.
        Enqueue("UPDATE dbo.REF_ORGANISME SET LibelleCourt='Elevage 68', LibelleLong='Office Rural Sud - Service Elevage', Denomination='Office Rural Sud - Service Elevage', Adresse1='3, rue Exemple', Adresse2='B.P. 00', CPostal='99002', Ville='AUTRE-VILLE', Telephone=NULL, Fax=NULL, Mail=NULL, DtDebValidite='01/01/1950', DtFinValidite=NULL, CodeComptabilite='CAH' WHERE IdOrganisme='EDE68';")
        ' Unlike the first two updates, this one sets Adresse2 and Fax to NULL explicitly, so any
        ' earlier values in those columns are cleared.
        Enqueue("UPDATE dbo.REF_ORGANISME SET LibelleCourt='GDS 67', LibelleLong='Union Vétérinaire Nord', Denomination='Union Vétérinaire Nord', Adresse1='2, rue Exemple', Adresse2=NULL, CPostal='99003', Ville='VILLE-TEST', Telephone='00.00.00.00.03', Fax=NULL, Mail=NULL, DtDebValidite='01/01/1950', DtFinValidite=NULL, CodeComptabilite='GDB' WHERE IdOrganisme='GDS67';")
    End Sub

    ''' <summary>
    ''' Widens TIERS.Detenteur to varchar(12), first removing what blocks the change. It then
    ''' recreates three schema-bound views over TIERS, reloads the table through sp_Reload_Tiers,
    ''' and adds a lookup for a holder. That lookup returns the single row with the latest
    ''' DtDebutActivite for a country, tiers number and holder, or no row when nothing matches.
    ''' </summary>
    Private Sub Maj_Tiers()
        ' The three TIERS views are dropped before the ALTER COLUMN, because a schema-bound view
        ' on Detenteur would stop its type from changing. V_TIERS_DernierePeriode goes last, since
        ' the other two select from it.
        EnqueueDropView("dbo.V_TIERS_CA67_DernierePeriode", True)
        EnqueueDropView("dbo.V_TIERS_Cheptel_DernierDetenteur", True)
        EnqueueDropView("dbo.V_TIERS_DernierePeriode", True)
        ' SQL Server also refuses to alter a column that an index covers. TIERS_idx3 is therefore
        ' dropped here and recreated under the same name right after the change.
        EnqueueDropIndex("dbo.TIERS", "TIERS_idx3", True)
        ' Detenteur stays nullable; only its length changes, to 12 characters.
        Enqueue("ALTER TABLE dbo.TIERS ALTER COLUMN Detenteur varchar(12) NULL;")
        ' Recreates the index on the widened column. The views then follow in dependency order.
        ' V_TIERS_DernierePeriode keeps, for each PaysTiers, NumTiers and TypeTiers, the rows
        ' whose DtDebutActivite equals the group maximum; two rows sharing that date both survive.
        ' The CA67 view keeps rows that have a CdBdChab67. The Cheptel view keeps TypeTiers 1
        ' under renamed key columns. TOP(100000) is what lets a view carry ORDER BY in SQL Server,
        ' but it caps the rows, and callers are not guaranteed that order.
        EnqueueCreateIndex("dbo.TIERS", "TIERS_idx3", "Detenteur", "PRIMARY")
        '   On créé la vue V_TIERS_DernierePeriode
        EnqueueWithInfo("CREATE VIEW dbo.V_TIERS_DernierePeriode" & Environment.NewLine &
                "WITH SCHEMABINDING" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "  SELECT t.TypeTiers," & Environment.NewLine &
                "         t.PaysTiers," & Environment.NewLine &
                "         t.NumTiers," & Environment.NewLine &
                "         t.DtDebutActivite," & Environment.NewLine &
                "         t.DtFinActivite," & Environment.NewLine &
                "         t.Civilite," & Environment.NewLine &
                "         t.Nom," & Environment.NewLine &
                "         t.Adresse," & Environment.NewLine &
                "         t.Adresse2," & Environment.NewLine &
                "         t.CPostal," & Environment.NewLine &
                "         t.Commune," & Environment.NewLine &
                "         t.Tel1," & Environment.NewLine &
                "         t.Tel2," & Environment.NewLine &
                "         t.Fax," & Environment.NewLine &
                "         t.Detenteur," & Environment.NewLine &
                "         t.CdBdChab67," & Environment.NewLine &
                "         t.NumCompta," & Environment.NewLine &
                "         t.NumSiren," & Environment.NewLine &
                "         t.CategorieCheptelBovin" & Environment.NewLine &
                "  FROM ((SELECT PaysTiers," & Environment.NewLine &
                "                NumTiers," & Environment.NewLine &
                "                TypeTiers," & Environment.NewLine &
                "                Max(DtDebutActivite) AS MaxDeDtDebutActivite" & Environment.NewLine &
                "         FROM dbo.TIERS" & Environment.NewLine &
                "         GROUP BY PaysTiers, NumTiers, TypeTiers" & Environment.NewLine &
                "        ) AS MaxTiers" & Environment.NewLine &
                "  INNER JOIN dbo.TIERS t" & Environment.NewLine &
                "  ON (t.PaysTiers = MaxTiers.PaysTiers) AND (t.NumTiers = MaxTiers.NumTiers) AND (t.TypeTiers = MaxTiers.TypeTiers) AND (t.DtDebutActivite = MaxTiers.MaxDeDtDebutActivite));")
        '   On créé la vue V_TIERS_CA67_DernierePeriode
        EnqueueWithInfo("CREATE VIEW dbo.V_TIERS_CA67_DernierePeriode" & Environment.NewLine &
                "WITH SCHEMABINDING AS" & Environment.NewLine &
                "  SELECT TOP(100000)" & Environment.NewLine &
                "         t.TypeTiers," & Environment.NewLine &
                "         t.PaysTiers AS CodeTiers," & Environment.NewLine &
                "         t.NumTiers," & Environment.NewLine &
                "         t.DtDebutActivite," & Environment.NewLine &
                "         t.DtFinActivite," & Environment.NewLine &
                "         t.Civilite," & Environment.NewLine &
                "         t.Nom," & Environment.NewLine &
                "         t.Adresse," & Environment.NewLine &
                "         t.Adresse2," & Environment.NewLine &
                "         t.CPostal," & Environment.NewLine &
                "         t.Commune," & Environment.NewLine &
                "         t.Tel1," & Environment.NewLine &
                "         t.Tel2," & Environment.NewLine &
                "         t.Fax," & Environment.NewLine &
                "         t.Detenteur," & Environment.NewLine &
                "         t.CdBdChab67," & Environment.NewLine &
                "         t.NumCompta," & Environment.NewLine &
                "         t.NumSiren," & Environment.NewLine &
                "         t.CategorieCheptelBovin" & Environment.NewLine &
                "  FROM dbo.V_TIERS_DernierePeriode t" & Environment.NewLine &
                "  WHERE t.CdBdChab67 IS NOT NULL" & Environment.NewLine &
                "  ORDER BY TypeTiers ASC, NumTiers ASC")
        '   On créé la vue V_TIERS_Cheptel_DernierDetenteur
        EnqueueWithInfo("CREATE VIEW dbo.V_TIERS_Cheptel_DernierDetenteur" & Environment.NewLine &
                "WITH SCHEMABINDING" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "  SELECT TOP(100000)" & Environment.NewLine &
                "         t.TypeTiers," & Environment.NewLine &
                "         t.PaysTiers AS PaysCheptel," & Environment.NewLine &
                "         t.NumTiers AS NumCheptel," & Environment.NewLine &
                "         t.DtDebutActivite," & Environment.NewLine &
                "         t.DtFinActivite," & Environment.NewLine &
                "         t.Civilite," & Environment.NewLine &
                "         t.Nom," & Environment.NewLine &
                "         t.Adresse," & Environment.NewLine &
                "         t.Adresse2," & Environment.NewLine &
                "         t.CPostal," & Environment.NewLine &
                "         t.Commune," & Environment.NewLine &
                "         t.Tel1," & Environment.NewLine &
                "         t.Tel2," & Environment.NewLine &
                "         t.Fax," & Environment.NewLine &
                "         t.Detenteur," & Environment.NewLine &
                "         t.CdBdChab67," & Environment.NewLine &
                "         t.NumCompta," & Environment.NewLine &
                "         t.NumSiren," & Environment.NewLine &
                "         t.CategorieCheptelBovin" & Environment.NewLine &
                "  FROM dbo.V_TIERS_DernierePeriode t" & Environment.NewLine &
                "  WHERE t.TypeTiers=1" & Environment.NewLine &
                "  ORDER BY NumTiers ASC")
        '   On rempli à nouveau la table TIERS histoire de bien la remplir !
        Enqueue("EXEC dbo.sp_Reload_Tiers;")
        '   On créé la nouvelle requete sp_get_TIERS_NumTiers_Detenteur_DernierLien
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_TIERS_NumTiers_Detenteur_DernierLien" & Environment.NewLine &
                "       @PaysTiers char(2)," & Environment.NewLine &
                "       @NumTiers varchar(8)," & Environment.NewLine &
                "       @Detenteur varchar(12)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     SELECT TOP(1) * FROM dbo.TIERS" & Environment.NewLine &
                "     WHERE ((PaysTiers=@PaysTiers) AND (NumTiers=@NumTiers) AND (Detenteur=@Detenteur))" & Environment.NewLine &
                "     ORDER BY DtDebutActivite DESC;" & Environment.NewLine &
                Environment.NewLine &
                "END")
    End Sub

    Private Sub Maj_AdhPrelAuto()
        ' Added nullable and never tightened. Authorisations whose tiers has no matching TIERS row
        ' keep NULL.
        Enqueue("ALTER TABLE dbo.FAC_ADH_PREL_AUTO ADD NumDetenteur varchar(12) NULL;")
        ' SQL Server's UPDATE ... FROM join gives each authorisation the Detenteur of its matching
        ' TIERS row. TIERS can hold several periods for one key; when several rows match, SQL
        ' Server applies one of them without a defined choice.
        Enqueue("UPDATE dbo.FAC_ADH_PREL_AUTO SET NumDetenteur=ti.Detenteur FROM dbo.FAC_ADH_PREL_AUTO adh INNER JOIN dbo.TIERS ti ON ((adh.TypeTiers=ti.TypeTiers) AND (adh.CpTiers=ti.PaysTiers) AND (adh.NumTiers=ti.NumTiers));")
        ' The index must be dropped before it can be recreated under the same name with a
        ' different column list.
        EnqueueDropIndex("dbo.FAC_ADH_PREL_AUTO", "FAC_ADH_PREL_AUTO_uq", True)
        ' NumDetenteur sits between the tiers and organisme columns. The lookup procedure altered
        ' below filters on these same columns plus the authorisation dates.
        EnqueueCreateIndex("dbo.FAC_ADH_PREL_AUTO", "FAC_ADH_PREL_AUTO_uq", "TypeTiers, CpTiers, NumTiers, NumDetenteur, CdOrganisme, CdCatPrest, DtDebutAutorisation", "PRIMARY")
        '   On modifie la procédure qui met à jour la table FAC_ADH_PREL par le TiersForm
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_ADH_PREL_AUTO" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdAdhesion int OUTPUT," & Environment.NewLine &
                "       @TypeTiers int," & Environment.NewLine &
                "       @CpTiers char(2)," & Environment.NewLine &
                "       @NumTiers char(8)," & Environment.NewLine &
                "       @CdOrganisme char(5)," & Environment.NewLine &
                "       @CdCatPrest varchar(5)," & Environment.NewLine &
                "       @DtDebutAutorisation datetime," & Environment.NewLine &
                "       @DtFinAutorisation datetime," & Environment.NewLine &
                "       @CodeBanque char(5)," & Environment.NewLine &
                "       @CodeGuichet char(5)," & Environment.NewLine &
                "       @NumCompte char(11)," & Environment.NewLine &
                "       @CleRib char(2)," & Environment.NewLine &
                "       @NomBanque varchar(30)," & Environment.NewLine &
                "       @Observations varchar(255)," & Environment.NewLine &
                "       @NumDetenteur varchar(12)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            BEGIN" & Environment.NewLine &
                "            INSERT INTO dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
                "                   (TypeTiers," & Environment.NewLine &
                "                    CpTiers," & Environment.NewLine &
                "                    NumTiers," & Environment.NewLine &
                "                    CdOrganisme," & Environment.NewLine &
                "                    CdCatPrest," & Environment.NewLine &
                "                    DtDebutAutorisation," & Environment.NewLine &
                "                    DtFinAutorisation," & Environment.NewLine &
                "                    CodeBanque," & Environment.NewLine &
                "                    CodeGuichet," & Environment.NewLine &
                "                    NumCompte," & Environment.NewLine &
                "                    CleRib," & Environment.NewLine &
                "                    NomBanque," & Environment.NewLine &
                "                    Observations," & Environment.NewLine &
                "                    NumDetenteur)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@TypeTiers," & Environment.NewLine &
                "                    @CpTiers," & Environment.NewLine &
                "                    @NumTiers," & Environment.NewLine &
                "                    @CdOrganisme," & Environment.NewLine &
                "                    @CdCatPrest," & Environment.NewLine &
                "                    @DtDebutAutorisation," & Environment.NewLine &
                "                    @DtFinAutorisation," & Environment.NewLine &
                "                    @CodeBanque," & Environment.NewLine &
                "                    @CodeGuichet," & Environment.NewLine &
                "                    @NumCompte," & Environment.NewLine &
                "                    @CleRib," & Environment.NewLine &
                "                    @NomBanque," & Environment.NewLine &
                "                    @Observations," & Environment.NewLine &
                "                    @NumDetenteur)" & Environment.NewLine &
                "            SET @IdAdhesion = SCOPE_IDENTITY();" & Environment.NewLine &
                "            END" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
                "            SET TypeTiers=@TypeTiers," & Environment.NewLine &
                "                CpTiers=@CpTiers," & Environment.NewLine &
                "                NumTiers=@NumTiers," & Environment.NewLine &
                "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                "                CdCatPrest=@CdCatPrest," & Environment.NewLine &
                "                DtDebutAutorisation=@DtDebutAutorisation," & Environment.NewLine &
                "                DtFinAutorisation=@DtFinAutorisation," & Environment.NewLine &
                "                CodeBanque=@CodeBanque," & Environment.NewLine &
                "                CodeGuichet=@CodeGuichet," & Environment.NewLine &
                "                NumCompte=@NumCompte," & Environment.NewLine &
                "                CleRib=@CleRib," & Environment.NewLine &
                "                NomBanque=@NomBanque," & Environment.NewLine &
                "                Observations=@Observations," & Environment.NewLine &
                "                NumDetenteur=@NumDetenteur" & Environment.NewLine &
                "            WHERE IdAdhesion=@IdAdhesion;" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
                "            WHERE IdAdhesion=@IdAdhesion;" & Environment.NewLine &
                Environment.NewLine &
                "END")
        '   On modifie la procédure de récupération d'une autorisation pour inclure le N°Detenteur
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_get_FAC_ADH_PREL_AUTO_TiersOrgaCatDt" & Environment.NewLine &
                "       @TypeTiers int," & Environment.NewLine &
                "       @CpTiers char(2)," & Environment.NewLine &
                "       @NumTiers char(8)," & Environment.NewLine &
                "       @NumDetenteur varchar(12)," & Environment.NewLine &
                "       @CdOrganisme char(5)," & Environment.NewLine &
                "       @CdCatPrest char(5)," & Environment.NewLine &
                "       @DtRecherche datetime" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     SELECT * FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
                "     WHERE ((TypeTiers=@TypeTiers)" & Environment.NewLine &
                "        AND (CpTiers=@CpTiers)" & Environment.NewLine &
                "        AND (NumTiers=@NumTiers)" & Environment.NewLine &
                "        AND (NumDetenteur=@NumDetenteur)" & Environment.NewLine &
                "        AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                "        AND (CdCatPrest=@CdCatPrest)" & Environment.NewLine &
                "        AND (((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation IS NULL))" & Environment.NewLine &
                "          OR ((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation>=@DtRecherche)))" & Environment.NewLine &
                "           );" & Environment.NewLine &
                Environment.NewLine &
                "END")
    End Sub

    ''' <summary>
    ''' Renames the bordereau year column to AnneeCompta, adds a link to an ATM bordereau, rebuilds
    ''' the summary view, and rewrites the procedures that named the old column. The maximum-number
    ''' lookup becomes scoped by the organisme's accounting code. Organismes sharing a
    ''' CodeComptabilite therefore share one NumOrdre sequence per year.
    ''' </summary>
    Private Sub Maj_Bordereau()
        ' Dropped before the rename, because the view names the Annee column and SQL Server blocks
        ' renaming a column that a schema-bound view references.
        EnqueueDropView("dbo.V_FAC_BORDEREAU", True)
        ' sp_rename keeps the data and the type; only the name changes. Procedures that still say
        ' Annee fail when run until they are altered, which the ALTERs below do for sp_getcol and
        ' sp_getmax.
        Enqueue("EXEC sp_rename '[dbo].[FAC_BORDEREAU].[Annee]', 'AnneeCompta', 'COLUMN';")
        ' CdBordereauATM is optional; existing bordereaux have none.
        Enqueue("ALTER TABLE dbo.FAC_BORDEREAU ADD CdBordereauATM int NULL;")
        ' The recreated view inner joins FAC_PAIEMENT, so a bordereau with no payment yields no
        ' row. One whose TypeBordereau has no FATYPA reference row is also left out. MontantTotal
        ' sums MontantPaye and NbPaiements counts the payments of each bordereau.
        ' Action_FAC_BORDEREAU gains @CdBordereauATM. sp_getmax_FAC_BORDEREAU returns NULL while
        ' no bordereau exists for that year and accounting code.
        EnqueueCreateIndex("dbo.FAC_BORDEREAU", "FAC_BORDEREAU_idx3", "CdBordereauATM", "PRIMARY")
        '   Modification de la vue V_FAC_BORDEREAU pour ajouter le no Bordereau ATM
        EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BORDEREAU" & Environment.NewLine &
                "WITH SCHEMABINDING" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "  SELECT b.IdBordereau," & Environment.NewLine &
                "         b.AnneeCompta," & Environment.NewLine &
                "         b.NumOrdre," & Environment.NewLine &
                "         b.CdOrganisme," & Environment.NewLine &
                "         b.TypeBordereau," & Environment.NewLine &
                "         RefFATYPA.LibRef AS LibTypeBordereau," & Environment.NewLine &
                "         b.DtEmission," & Environment.NewLine &
                "         b.DtValidation," & Environment.NewLine &
                "         ty.IdTypeCotisation," & Environment.NewLine &
                "         ty.Libelle," & Environment.NewLine &
                "         ty.CdCampagne," & Environment.NewLine &
                "         b.CdBordereauATM," & Environment.NewLine &
                "         Sum(pa.MontantPaye) AS MontantTotal," & Environment.NewLine &
                "         Count(pa.IDPaiement) AS NbPaiements" & Environment.NewLine &
                "FROM ((dbo.FAC_BORDEREAU b" & Environment.NewLine &
                "INNER JOIN dbo.FAC_TYPE_COTISATION ty ON b.CdTypeCotisation = ty.IdTypeCotisation)" & Environment.NewLine &
                "INNER JOIN dbo.FAC_PAIEMENT pa ON b.IdBordereau = pa.CdBordereau)" & Environment.NewLine &
                "INNER JOIN (SELECT ValRef, LibRef FROM dbo.REF_DIVERS WHERE CodeRef='FATYPA') AS RefFATYPA ON b.TypeBordereau = RefFATYPA.ValRef" & Environment.NewLine &
                "GROUP BY b.IdBordereau," & Environment.NewLine &
                "         b.AnneeCompta," & Environment.NewLine &
                "         b.NumOrdre," & Environment.NewLine &
                "         b.CdOrganisme," & Environment.NewLine &
                "         b.TypeBordereau," & Environment.NewLine &
                "         RefFATYPA.LibRef," & Environment.NewLine &
                "         b.DtEmission," & Environment.NewLine &
                "         b.DtValidation," & Environment.NewLine &
                "         ty.IdTypeCotisation," & Environment.NewLine &
                "         ty.Libelle," & Environment.NewLine &
                "         ty.CdCampagne," & Environment.NewLine &
                "         b.CdBordereauATM;")
        '   Modification de la procédure des bordereaux
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_BORDEREAU" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdBordereau int OUTPUT," & Environment.NewLine &
                "       @AnneeCompta char(2)," & Environment.NewLine &
                "       @TypeBordereau char(1)," & Environment.NewLine &
                "       @NumOrdre smallint," & Environment.NewLine &
                "       @DtEmission datetime," & Environment.NewLine &
                "       @DtValidation datetime," & Environment.NewLine &
                "       @CdOrganisme char(5)," & Environment.NewLine &
                "       @CdTypeCotisation int," & Environment.NewLine &
                "       @CdBordereauATM int" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            BEGIN" & Environment.NewLine &
                "            INSERT INTO dbo.FAC_BORDEREAU" & Environment.NewLine &
                "                   (AnneeCompta," & Environment.NewLine &
                "                    NumOrdre," & Environment.NewLine &
                "                    TypeBordereau," & Environment.NewLine &
                "                    DtEmission," & Environment.NewLine &
                "                    DtValidation," & Environment.NewLine &
                "                    CdOrganisme," & Environment.NewLine &
                "                    CdTypeCotisation," & Environment.NewLine &
                "                    CdBordereauATM)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@AnneeCompta," & Environment.NewLine &
                "                    @NumOrdre," & Environment.NewLine &
                "                    @TypeBordereau," & Environment.NewLine &
                "                    @DtEmission," & Environment.NewLine &
                "                    @DtValidation," & Environment.NewLine &
                "                    @CdOrganisme," & Environment.NewLine &
                "                    @CdTypeCotisation," & Environment.NewLine &
                "                    @CdBordereauATM);" & Environment.NewLine &
                "            SET @IdBordereau = SCOPE_IDENTITY();" & Environment.NewLine &
                "            END" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.FAC_BORDEREAU" & Environment.NewLine &
                "            SET AnneeCompta=@AnneeCompta," & Environment.NewLine &
                "                NumOrdre=@NumOrdre," & Environment.NewLine &
                "                TypeBordereau=@TypeBordereau," & Environment.NewLine &
                "                DtEmission=@DtEmission," & Environment.NewLine &
                "                DtValidation=@DtValidation," & Environment.NewLine &
                "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                "                CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
                "                CdBordereauATM=@CdBordereauATM" & Environment.NewLine &
                "            WHERE IdBordereau=@IdBordereau;" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_BORDEREAU" & Environment.NewLine &
                "            WHERE IdBordereau = @IdBordereau;" & Environment.NewLine &
                Environment.NewLine &
                "END")
        '   On va modifier la procédure qui récupère la collection de bordereaux...la raison étant que le nom de la colonne
        '   Annee-->AnneeCompta dans la table FAC_BORDEREAU...
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_BORDEREAU" & Environment.NewLine &
                "       @CdOrganisme char(5)," & Environment.NewLine &
                "       @AnneeCompta char(2)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     SELECT *" & Environment.NewLine &
                "     FROM dbo.FAC_BORDEREAU" & Environment.NewLine &
                "     WHERE ((CdOrganisme=@CdOrganisme) AND (AnneeCompta=@AnneeCompta)) ORDER BY NumOrdre DESC" & Environment.NewLine &
                "END")
        '   On met à jour la procédure qui va renvoyer le dernier no d'ordre des bordereaux en utilisant l'identifiant de la compta
        '   au niveau des organismes...
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getmax_FAC_BORDEREAU" & Environment.NewLine &
                "       @CdComptabilite varchar(3)," & Environment.NewLine &
                "       @AnneeCompta char(2)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     SELECT Max(b.NumOrdre)" & Environment.NewLine &
                "     FROM dbo.FAC_BORDEREAU b" & Environment.NewLine &
                "     INNER JOIN dbo.REF_ORGANISME o" & Environment.NewLine &
                "     ON b.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                "     WHERE ((b.AnneeCompta=@AnneeCompta) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                "END")
    End Sub

    ''' <summary>
    ''' Adds a value date to commandes and renames DtSaisie to DtCreation. The rewritten Action
    ''' procedure stamps DtCreation with GETDATE on insert, while the caller supplies DtValeur.
    ''' Lookup by number and the maximum number are both scoped by year and accounting code, so the
    ''' same NumCommande may exist under different accounting codes.
    ''' </summary>
    Private Sub Maj_Commande()
        ' First step of the add, fill and tighten sequence this class uses for every new required
        ' column.
        Enqueue("ALTER TABLE dbo.FAC_CDE_COMMANDE ADD DtValeur datetime NULL;")
        ' Copies DtSaisie before the rename two lines down. Reversing these steps would make this
        ' UPDATE name a column that no longer exists.
        Enqueue("UPDATE dbo.FAC_CDE_COMMANDE SET DtValeur=DtSaisie;")
        ' Existing commandes keep their entry date as their value date. From now on DtValeur is
        ' required on every insert and update.
        Enqueue("ALTER TABLE dbo.FAC_CDE_COMMANDE ALTER COLUMN DtValeur datetime NOT NULL;")
        ' After the rename, the 'U' branch of the rewritten Action procedure never touches
        ' DtCreation, and the per-tiers list sorts on it, newest first. sp_getmax_FAC_CDE_COMMANDE
        ' returns NULL while the year and accounting code have no commande.
        Enqueue("EXEC sp_rename '[dbo].[FAC_CDE_COMMANDE].[DtSaisie]', 'DtCreation', 'COLUMN';")

        '   Modif de la procédure Action_FAC_CDE_COMMANDE
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_CDE_COMMANDE" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdCommande int OUTPUT," & Environment.NewLine &
                "       @NumCommande smallint," & Environment.NewLine &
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
                "       @DtValeur datetime" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            BEGIN" & Environment.NewLine &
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
                "                    DtValeur)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@NumCommande," & Environment.NewLine &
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
                "                    @DtValeur);" & Environment.NewLine &
                "            SET @IdCommande = SCOPE_IDENTITY();" & Environment.NewLine &
                "            END" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                "            SET NumCommande=@NumCommande," & Environment.NewLine &
                "                CdAnnee=@CdAnnee," & Environment.NewLine &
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
                "                DtValeur=@DtValeur" & Environment.NewLine &
                "            WHERE IdCommande=@IdCommande;" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                "            WHERE IdCommande = @IdCommande;" & Environment.NewLine &
                Environment.NewLine &
                "END")
        '   Modif de la procédure qui retournera le dernier no d'ordre de la table des commandes en tenant compte
        '   de l'identifiant de la comptabilité (hors délégation)... :-)
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getmax_FAC_CDE_COMMANDE" & Environment.NewLine &
                "       @CdComptabilite varchar(3)," & Environment.NewLine &
                "       @CdAnnee char(2)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     SELECT Max(c.NumCommande)" & Environment.NewLine &
                "     FROM dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
                "     INNER JOIN dbo.REF_ORGANISME o" & Environment.NewLine &
                "     ON c.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                "     WHERE ((c.CdAnnee=@CdAnnee) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                "END")
        '   Modif de la procédure qui va récupérer le N°Ordre commande en fonction de L'ID compta(hors délégation)
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_get_FAC_CDE_COMMANDE_Num" & Environment.NewLine &
                "       @NumCommande smallint," & Environment.NewLine &
                "       @CdAnnee char(2)," & Environment.NewLine &
                "       @CodeComptabilite varchar(3)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     SELECT c.*" & Environment.NewLine &
                "     FROM dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
                "     INNER JOIN dbo.REF_ORGANISME o" & Environment.NewLine &
                "     ON c.CdOrganisme = o.IdOrganisme" & Environment.NewLine &
                "     WHERE ((c.NumCommande=@NumCommande) AND (c.CdAnnee=@CdAnnee) AND (o.CodeComptabilite=@CodeComptabilite))" & Environment.NewLine &
                "END")
        '   Modif de la procédure pour lister les commandes suivant le Tiers.
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_CDE_COMMANDE_Tiers" & Environment.NewLine &
                "       @TypeTiers int," & Environment.NewLine &
                "       @CpTiers char(2)," & Environment.NewLine &
                "       @NumTiers char(8)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     SELECT *" & Environment.NewLine &
                "     FROM dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                "     WHERE ((TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers)) ORDER BY DtCreation DESC" & Environment.NewLine &
                "END")
    End Sub

    Private Sub Maj_Cotisation()
        Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD DtValeur datetime NULL;")
        ' Fill step between the nullable ADD and the NOT NULL change. The change that follows
        ' needs every existing row to have a non-null DtCreation at this point.
        Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET DtValeur=DtCreation;")
        ' Callers of Action_FAC_COMPL_COTISATION must pass a non-null @DtValeur from now on, or
        ' the insert or update fails.
        Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN DtValeur datetime NOT NULL;")

        '   Modif de la procédure Action_FAC_COMPL_COTISATION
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
                "       @AdhEstElevage bit," & Environment.NewLine &
                "       @SectCL varchar(3)," & Environment.NewLine &
                "       @DtEditLivreBovin datetime," & Environment.NewLine &
                "       @NbBovins smallint," & Environment.NewLine &
                "       @NbPages tinyint," & Environment.NewLine &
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
                "       @AvecForfaitIpg bit," & Environment.NewLine &
                "       @AvecIpgSurNbBovins bit," & Environment.NewLine &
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
                "       @DtValeur datetime" & Environment.NewLine &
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
                "                    AdhEstElevage," & Environment.NewLine &
                "                    SectCL," & Environment.NewLine &
                "                    DtEditLivreBovin," & Environment.NewLine &
                "                    NbBovins," & Environment.NewLine &
                "                    NbPages," & Environment.NewLine &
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
                "                    AvecForfaitIpg," & Environment.NewLine &
                "                    AvecIpgSurNbBovins," & Environment.NewLine &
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
                "                    DtValeur)" & Environment.NewLine &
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
                "                    @AdhEstElevage," & Environment.NewLine &
                "                    @SectCL," & Environment.NewLine &
                "                    @DtEditLivreBovin," & Environment.NewLine &
                "                    @NbBovins," & Environment.NewLine &
                "                    @NbPages," & Environment.NewLine &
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
                "                    @AvecForfaitIpg," & Environment.NewLine &
                "                    @AvecIpgSurNbBovins," & Environment.NewLine &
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
                "                    @DtValeur);" & Environment.NewLine &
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
                "                AdhEstElevage=@AdhEstElevage," & Environment.NewLine &
                "                SectCL=@SectCL," & Environment.NewLine &
                "                DtEditLivreBovin=@DtEditLivreBovin," & Environment.NewLine &
                "                NbBovins=@NbBovins," & Environment.NewLine &
                "                NbPages=@NbPages," & Environment.NewLine &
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
                "                AvecForfaitIpg=@AvecForfaitIpg," & Environment.NewLine &
                "                AvecIpgSurNbBovins=@AvecIpgSurNbBovins," & Environment.NewLine &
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
                "                DtValeur=@DtValeur" & Environment.NewLine &
                "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine &
                Environment.NewLine &
                "END")

    End Sub

    Private Sub Maj_LotPaiement()
        EnqueueDropForeignKey("dbo.FAC_LOTPAIEMENTS", "FAC_LOTPAIEMENTS_fk2")
        EnqueueDropIndex("dbo.FAC_LOTPAIEMENTS", "FAC_LOTPAIEMENTS_idx", True)
        EnqueueDropColumn("dbo", "FAC_LOTPAIEMENTS", "CdCompte", False)
        ' Libelle holds up to 100 characters and becomes required after the fill below.
        Enqueue("ALTER TABLE dbo.FAC_LOTPAIEMENTS ADD Libelle varchar(100) NULL;")
        ' 'N/A' is a placeholder so the NOT NULL change succeeds. New lots receive their real
        ' label through @Libelle.
        Enqueue("UPDATE dbo.FAC_LOTPAIEMENTS SET Libelle='N/A';")
        Enqueue("ALTER TABLE dbo.FAC_LOTPAIEMENTS ALTER COLUMN Libelle varchar(100) NOT NULL;")
        '   Modif de la procédure Action_FAC_LOTPAIEMENTS
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_LOTPAIEMENTS" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdLotPaiements int OUTPUT," & Environment.NewLine &
                "       @CdOrganisme char(5)," & Environment.NewLine &
                "       @CdAnnee char(2)," & Environment.NewLine &
                "       @NumLot smallint," & Environment.NewLine &
                "       @DtCreation datetime," & Environment.NewLine &
                "       @Commentaire varchar(255)," & Environment.NewLine &
                "       @DtCompta datetime," & Environment.NewLine &
                "       @Libelle varchar(100)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            BEGIN" & Environment.NewLine &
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
                "                    @NumLot," & Environment.NewLine &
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
                "                NumLot=@NumLot," & Environment.NewLine &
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
        '   Modif de la procédure qui renvoit le max des numéros des lot de paiement en utilisant l'identifiant de la comptabilité
        '   dans les organismes...
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getmax_FAC_LOTPAIEMENTS" & Environment.NewLine &
                "       @CdComptabilite varchar(3)," & Environment.NewLine &
                "       @CdAnnee char(2)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     SELECT Max(lp.NumLot)" & Environment.NewLine &
                "     FROM dbo.FAC_LOTPAIEMENTS lp" & Environment.NewLine &
                "     INNER JOIN dbo.REF_ORGANISME o" & Environment.NewLine &
                "     ON lp.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                "     WHERE ((lp.CdAnnee=@CdAnnee) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                "END")
    End Sub

    Private Sub Maj_DemandeFact()
        EnqueueDropForeignKey("dbo.FAC_DEMANDE_FACTURATION", "FAC_DEMANDE_FACTURATION_fk2")
        EnqueueDropIndex("dbo.FAC_DEMANDE_FACTURATION", "FAC_DEMANDE_FACTURATION_idx2", True)
        EnqueueDropColumn("dbo", "FAC_DEMANDE_FACTURATION", "CdCompte", False)
        '   Modif de la procédure Action_FAC_DEMANDE_FACTURATION...
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdDemFact int OUTPUT," & Environment.NewLine &
                "       @CdOrganisme char(5)," & Environment.NewLine &
                "       @Annee char(2)," & Environment.NewLine &
                "       @NumDemande smallint," & Environment.NewLine &
                "       @DtCreation datetime," & Environment.NewLine &
                "       @DtCompta datetime," & Environment.NewLine &
                "       @TypeFacture char(1)," & Environment.NewLine &
                "       @DtEcheance datetime," & Environment.NewLine &
                "       @DtReglement datetime," & Environment.NewLine &
                "       @LibelleObjet varchar(100)," & Environment.NewLine &
                "       @Observations varchar(255)," & Environment.NewLine &
                "       @DtTransCompta datetime," & Environment.NewLine &
                "       @ModeTransCompta varchar(1)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            BEGIN" & Environment.NewLine &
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
                "                    ModeTransCompta)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@CdOrganisme," & Environment.NewLine &
                "                    @Annee," & Environment.NewLine &
                "                    @NumDemande," & Environment.NewLine &
                "                    @DtCreation," & Environment.NewLine &
                "                    @DtCompta," & Environment.NewLine &
                "                    @TypeFacture," & Environment.NewLine &
                "                    @DtEcheance," & Environment.NewLine &
                "                    @DtReglement," & Environment.NewLine &
                "                    @LibelleObjet," & Environment.NewLine &
                "                    @Observations," & Environment.NewLine &
                "                    @DtTransCompta," & Environment.NewLine &
                "                    @ModeTransCompta)" & Environment.NewLine &
                "            SET @IdDemFact = SCOPE_IDENTITY();" & Environment.NewLine &
                "            END" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                "                Annee=@Annee," & Environment.NewLine &
                "                NumDemande=@NumDemande," & Environment.NewLine &
                "                DtCreation=@DtCreation," & Environment.NewLine &
                "                DtCompta=@DtCompta," & Environment.NewLine &
                "                TypeFacture=@TypeFacture," & Environment.NewLine &
                "                DtEcheance=@DtEcheance," & Environment.NewLine &
                "                DtReglement=@DtReglement," & Environment.NewLine &
                "                LibelleObjet=@LibelleObjet," & Environment.NewLine &
                "                Observations=@Observations," & Environment.NewLine &
                "                DtTransCompta=@DtTransCompta," & Environment.NewLine &
                "                ModeTransCompta=@ModeTransCompta" & Environment.NewLine &
                "            WHERE IdDemFact=@IdDemFact;" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                "            WHERE IdDemFact = @IdDemFact;" & Environment.NewLine &
                Environment.NewLine &
                "END")
        '   On modifie la procédure get N°Max demande de facturation en utilisant l'identifiant de la comptabilité à travers l'organisme...
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getmax_FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                "       @CdComptabilite varchar(3)," & Environment.NewLine &
                "       @Annee char(2)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     SELECT Max(df.NumDemande)" & Environment.NewLine &
                "     FROM dbo.FAC_DEMANDE_FACTURATION df" & Environment.NewLine &
                "     INNER JOIN dbo.REF_ORGANISME o" & Environment.NewLine &
                "     ON df.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                "     WHERE ((df.Annee=@Annee) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                "END")
    End Sub

    ''' <summary>
    ''' Puts the account link on tariff articles. A required Remisable flag is added, set to 0 for
    ''' existing rows, along with an optional CdCompte that references FAC_COMPTES, with its own
    ''' index and foreign key. The Action procedure takes both as new final parameters, and its 'I'
    ''' branch returns the new key through SCOPE_IDENTITY.
    ''' </summary>
    Private Sub Maj_TarifArticle()
        Enqueue("ALTER TABLE dbo.FAC_TARIF_ARTICLE ADD Remisable bit NULL;")
        ' 0 marks every existing article as not discountable until it is edited.
        Enqueue("UPDATE dbo.FAC_TARIF_ARTICLE SET Remisable=0;")
        Enqueue("ALTER TABLE dbo.FAC_TARIF_ARTICLE ALTER COLUMN Remisable bit NOT NULL;")
        ' CdCompte stays nullable. Articles without an account are never counted by the checks in
        ' Maj_Compte, because those tests compare CdCompte with a given value.
        Enqueue("ALTER TABLE dbo.FAC_TARIF_ARTICLE ADD CdCompte int NULL;")
        '   On créé l'index et la clé étrangère
        EnqueueCreateIndex("dbo.FAC_TARIF_ARTICLE", "FAC_TARIF_ARTICLE_idx", "CdCompte", "PRIMARY")
        ' NO ACTION means a FAC_COMPTES row still referenced by an article cannot be deleted.
        ' sp_getUsed_FAC_COMPTES, rewritten next, reports how many articles use an account.
        EnqueueCreateForeignKey("dbo.FAC_TARIF_ARTICLE", "FAC_TARIF_ARTICLE_fk2", "CdCompte", "dbo.FAC_COMPTES", "IdCompte", "NO ACTION", "NO ACTION")
        '   On modifie la procedure stockée qui met à jour les TarifsArticle...
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TARIF_ARTICLE" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdTarifArticle int OUTPUT," & Environment.NewLine &
                "       @CdOrganisme char(5)," & Environment.NewLine &
                "       @Libelle varchar(50)," & Environment.NewLine &
                "       @MontantUnitHT decimal(10,4)," & Environment.NewLine &
                "       @TauxTVA decimal(4,3)," & Environment.NewLine &
                "       @DtDebValidite datetime," & Environment.NewLine &
                "       @DtFinValidite datetime," & Environment.NewLine &
                "       @CdCategorie varchar(5)," & Environment.NewLine &
                "       @CdReference varchar(10)," & Environment.NewLine &
                "       @Remisable bit," & Environment.NewLine &
                "       @CdCompte int" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            BEGIN" & Environment.NewLine &
                "            INSERT INTO dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
                "                   (CdOrganisme," & Environment.NewLine &
                "                    Libelle," & Environment.NewLine &
                "                    MontantUnitHT," & Environment.NewLine &
                "                    TauxTVA," & Environment.NewLine &
                "                    DtDebValidite," & Environment.NewLine &
                "                    DtFinValidite," & Environment.NewLine &
                "                    CdCategorie," & Environment.NewLine &
                "                    CdReference," & Environment.NewLine &
                "                    Remisable," & Environment.NewLine &
                "                    CdCompte)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@CdOrganisme," & Environment.NewLine &
                "                    @Libelle," & Environment.NewLine &
                "                    @MontantUnitHT," & Environment.NewLine &
                "                    @TauxTVA," & Environment.NewLine &
                "                    @DtDebValidite," & Environment.NewLine &
                "                    @DtFinValidite," & Environment.NewLine &
                "                    @CdCategorie," & Environment.NewLine &
                "                    @CdReference," & Environment.NewLine &
                "                    @Remisable," & Environment.NewLine &
                "                    @CdCompte);" & Environment.NewLine &
                "            SET @IdTarifArticle = SCOPE_IDENTITY();" & Environment.NewLine &
                "            END" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
                "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                "                Libelle=@Libelle," & Environment.NewLine &
                "                MontantUnitHT=@MontantUnitHT," & Environment.NewLine &
                "                TauxTVA=@TauxTVA," & Environment.NewLine &
                "                DtDebValidite=@DtDebValidite," & Environment.NewLine &
                "                DtFinValidite=@DtFinValidite," & Environment.NewLine &
                "                CdCategorie=@CdCategorie," & Environment.NewLine &
                "                CdReference=@CdReference," & Environment.NewLine &
                "                Remisable=@Remisable," & Environment.NewLine &
                "                CdCompte=@CdCompte" & Environment.NewLine &
                "            WHERE IdTarifArticle=@IdTarifArticle;" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
                "            WHERE IdTarifArticle = @IdTarifArticle;" & Environment.NewLine &
                Environment.NewLine &
                "END")
    End Sub

    ''' <summary>
    ''' Rewrites the two account checks so they look at tariff articles. sp_getUsed_FAC_COMPTES
    ''' returns NbUsed, the number of articles using the account. sp_getIncoherent_FAC_COMPTES
    ''' counts the account's articles whose validity falls outside a proposed account window. With
    ''' an open-ended window starting on day 10, only articles starting before day 10 count. With a
    ''' window from day 10 to day 20, an article also counts when it has no end or ends after day
    ''' 20: days 12 to 25 counts, days 12 to 18 does not.
    ''' </summary>
    Private Sub Maj_Compte()
        ' Drops the per-account statistics procedure. CreateLastElements creates a similarly named
        ' procedure that groups by prestation.
        EnqueueDropProcedure("dbo.sp_ElementsAFacturerParComptePourAnneeOrganismeType", True)
        '   On modifie la procédure est-ce que le compte est utilisé...
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getUsed_FAC_COMPTES" & Environment.NewLine &
                "       @CdCompte int" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "  DECLARE @Nb AS int;" & Environment.NewLine &
                Environment.NewLine &
                "  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine &
                "           FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
                "           WHERE CdCompte=@CdCompte);" & Environment.NewLine &
                Environment.NewLine &
                "  SELECT @Nb AS NbUsed;" & Environment.NewLine &
                Environment.NewLine &
                "END")
        '   On modifie la procédure de vérif des incohérences des comptes vis à vis des TarifsArticle,
        '   elle nous retourne le nombre d'incohérences :-)
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getIncoherent_FAC_COMPTES" & Environment.NewLine &
                "       @CdCompte int," & Environment.NewLine &
                "       @DtDebValidite datetime," & Environment.NewLine &
                "       @DtFinValidite datetime" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     DECLARE @Nb AS int;" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@DtFinValidite is Null)" & Environment.NewLine &
                "          BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "               SET @Nb = (SELECT COUNT(*)" & Environment.NewLine &
                "               FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
                "               WHERE ((CdCompte=@CdCompte) AND (DtDebValidite<@DtDebValidite)))" & Environment.NewLine &
                Environment.NewLine &
                "          END" & Environment.NewLine &
                "     ELSE" & Environment.NewLine &
                "          BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "               SET @Nb = (SELECT COUNT(*)" & Environment.NewLine &
                "               FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
                "               WHERE ((CdCompte=@CdCompte) AND (DtDebValidite<@DtDebValidite)) OR ((CdCompte=@CdCompte) AND ((DtFinValidite IS NULL) OR (DtFinValidite>@DtFinValidite))))" & Environment.NewLine &
                Environment.NewLine &
                "          END" & Environment.NewLine &
                Environment.NewLine &
                "     SELECT @Nb AS NbIncoherent;" & Environment.NewLine &
                Environment.NewLine &
                "END")
    End Sub

    Private Sub Maj_Prestation()
        EnqueueDropProcedure("dbo.sp_getcol_FAC_PRESTATIONS_OrganismeCompte", True)
        ' Start of the prestation validity window; it is nullable only until the fill below.
        Enqueue("ALTER TABLE dbo.FAC_PRESTATIONS ADD DtDebValidite datetime NULL;")
        ' Every existing prestation gets a fixed early start date, so the date filters treat it as
        ' valid long before any invoice year.
        Enqueue("UPDATE dbo.FAC_PRESTATIONS SET DtDebValidite='01/01/1950';")
        Enqueue("ALTER TABLE dbo.FAC_PRESTATIONS ALTER COLUMN DtDebValidite datetime NOT NULL;")
        ' Open end: a NULL DtFinValidite means the prestation stays valid, and every date filter
        ' in this class tests IS NULL for that case.
        Enqueue("ALTER TABLE dbo.FAC_PRESTATIONS ADD DtFinValidite datetime NULL;")
        '   On verif la cohérence des Commandes et Factures en fonction des dates de validité d'une prestation
        '   et on retourne le nombre d'incohérences...
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getIncoherent_FAC_PRESTATION" & Environment.NewLine &
                "       @CdPrestation int," & Environment.NewLine &
                "       @DtDebValidite datetime," & Environment.NewLine &
                "       @DtFinValidite datetime" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     DECLARE @Nb AS int;" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@DtFinValidite is Null)" & Environment.NewLine &
                "          BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "               SET @Nb = (SELECT COUNT(*)" & Environment.NewLine &
                "               FROM dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                "               WHERE ((CdPrestation=@CdPrestation) AND (DtValeur<@DtDebValidite)))" & Environment.NewLine &
                Environment.NewLine &
                "               SET @Nb = @Nb + (SELECT COUNT(*)" & Environment.NewLine &
                "               FROM dbo.FAC_FACTURE" & Environment.NewLine &
                "               WHERE ((CdPrestation=@CdPrestation) AND (DtValeur<@DtDebValidite)))" & Environment.NewLine &
                Environment.NewLine &
                "          END" & Environment.NewLine &
                "     ELSE" & Environment.NewLine &
                "          BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "               SET @Nb = (SELECT COUNT(*)" & Environment.NewLine &
                "               FROM dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                "               WHERE ((CdPrestation=@CdPrestation) AND (DtValeur<@DtDebValidite)) OR ((CdPrestation=@CdPrestation) AND (DtValeur>@DtFinValidite)))" & Environment.NewLine &
                Environment.NewLine &
                "               SET @Nb = @Nb + (SELECT COUNT(*)" & Environment.NewLine &
                "               FROM dbo.FAC_FACTURE" & Environment.NewLine &
                "               WHERE ((CdPrestation=@CdPrestation) AND (DtValeur<@DtDebValidite)) OR ((CdPrestation=@CdPrestation) AND (DtValeur>@DtFinValidite)))" & Environment.NewLine &
                Environment.NewLine &
                "          END" & Environment.NewLine &
                Environment.NewLine &
                "     SELECT @Nb AS NbIncoherent;" & Environment.NewLine &
                Environment.NewLine &
                "END")
        '   On créée une nouvelle procédure qui renvoit la collection des prestations valides
        '   pour l'organisme à une date donnée...
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_PRESTATIONS_OrganismeDate" & Environment.NewLine &
                "       @Dt datetime," & Environment.NewLine &
                "       @CdOrganisme char(5)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     SELECT *" & Environment.NewLine &
                "     FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                "     WHERE ((DtDebValidite<=@Dt) AND ((DtFinValidite>@DT) OR (DtFinValidite IS NULL)))" & Environment.NewLine &
                "       AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                "     ORDER BY dbo.FAC_PRESTATIONS.LibPrestation ASC" & Environment.NewLine &
                "END")
    End Sub

    ''' <summary>
    ''' Removes FAC_RATT_COMPTES and what is built on it, from the outside in. Procedures go first,
    ''' then both foreign keys, both indexes, the primary key, and finally the table.
    ''' EnqueueDropForeignKey is the only drop helper here called without a trailing flag.
    ''' </summary>
    Private Sub Maj_RattCompte()
        EnqueueDropProcedure("dbo.Action_FAC_RATT_COMPTES", True)
        EnqueueDropProcedure("dbo.sp_getUsed_FAC_PRESTATIONS", True)
        EnqueueDropProcedure("dbo.sp_get_FAC_RATT_COMPTES", True)
        EnqueueDropProcedure("dbo.sp_getchevauchement_FAC_RATT_COMPTES", True)
        EnqueueDropProcedure("dbo.sp_getcol_FAC_PRESTATIONS_OrganismeCompte", True)
        EnqueueDropProcedure("dbo.sp_getcol_FAC_CDE_COMMANDE_EnCoursForLotPaiements", True)
        EnqueueDropProcedure("dbo.sp_getcol_FAC_RATT_COMPTES", True)
        EnqueueDropForeignKey("dbo.FAC_RATT_COMPTES", "FAC_RATT_COMPTES_fk")
        EnqueueDropForeignKey("dbo.FAC_RATT_COMPTES", "FAC_RATT_COMPTES_fk2")
        EnqueueDropIndex("dbo.FAC_RATT_COMPTES", "FAC_RATT_COMPTES_idx", True)
        EnqueueDropIndex("dbo.FAC_RATT_COMPTES", "FAC_RATT_COMPTES_idx2", True)
        EnqueueDropPrimaryKey("dbo.FAC_RATT_COMPTES", "FAC_RATT_COMPTES_pk", True)
        EnqueueDropTable("dbo.FAC_RATT_COMPTES", True)
    End Sub

    ''' <summary>
    ''' The new primary key reuses the old key's name, which is why the old key is dropped first.
    ''' CdAnnee is read to derive CdTypeCotisation before it is dropped. The rewritten procedures
    ''' look up versions by IdVersion, or by cotisation type and version number. sp_getcol lists a
    ''' type's versions by ascending NumVersion, and sp_getmax returns NULL for a type with no
    ''' version yet.
    ''' </summary>
    Private Sub Maj_VersionListeCompta()
        '       -       Suppression de la clé primaire de la table
        '       -       Ajout d'un champ identifiant CdTypeCotisation
        '       -       Ajout des valeurs actuels concernant les identifiants des TypeCotisations...
        '       -       On change le champ en not null
        '       -       Ajout du champ compteur auto "IdVersion"
        '       -       Ajout du champ Utilisateur
        '       -       Ajout du Commentaire
        '       -       Suppression du champ Année
        '       -       Création de la clé primaire avec IdVersion
        EnqueueDropPrimaryKey("dbo.FAC_VERSION_LISTE_COMPTA", "FAC_VERSION_LISTE_COMPTA_pk", True)
        ' Added nullable so existing rows can be filled from CdAnnee in the next statements.
        Enqueue("ALTER TABLE dbo.FAC_VERSION_LISTE_COMPTA ADD CdTypeCotisation int NULL;")
        ' Each listed CdAnnee is mapped to one fixed cotisation type id. The foreign key created
        ' later requires each of these ids to exist in FAC_TYPE_COTISATION.
        Enqueue("UPDATE dbo.FAC_VERSION_LISTE_COMPTA SET CdTypeCotisation=2 WHERE CdAnnee='05';")
        Enqueue("UPDATE dbo.FAC_VERSION_LISTE_COMPTA SET CdTypeCotisation=5 WHERE CdAnnee='06';")
        Enqueue("UPDATE dbo.FAC_VERSION_LISTE_COMPTA SET CdTypeCotisation=8 WHERE CdAnnee='07';")
        Enqueue("UPDATE dbo.FAC_VERSION_LISTE_COMPTA SET CdTypeCotisation=11 WHERE CdAnnee='08';")
        Enqueue("UPDATE dbo.FAC_VERSION_LISTE_COMPTA SET CdTypeCotisation=19 WHERE CdAnnee='09';")
        ' A row whose CdAnnee is not among the five mapped values would still be NULL here and
        ' stop this change.
        Enqueue("ALTER TABLE dbo.FAC_VERSION_LISTE_COMPTA ALTER COLUMN CdTypeCotisation int NOT NULL;")
        ' SQL Server numbers existing rows when an IDENTITY column is added, so old versions
        ' receive ids without any UPDATE. New rows get theirs from Action_FAC_VERSION_LISTE_COMPTA
        ' through SCOPE_IDENTITY.
        Enqueue("ALTER TABLE dbo.FAC_VERSION_LISTE_COMPTA ADD IdVersion int IDENTITY(1, 1) NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_VERSION_LISTE_COMPTA ADD Utilisateur varchar(10) NULL;")
        ' Existing versions all receive one fixed user name so the NOT NULL change can follow.
        Enqueue("UPDATE dbo.FAC_VERSION_LISTE_COMPTA SET Utilisateur='calnovel';")
        Enqueue("ALTER TABLE dbo.FAC_VERSION_LISTE_COMPTA ALTER COLUMN Utilisateur varchar(10) NOT NULL;")
        ' Commentaire is optional and stays NULL for existing versions.
        Enqueue("ALTER TABLE dbo.FAC_VERSION_LISTE_COMPTA ADD Commentaire varchar(255) NULL;")
        ' Dropped only after the UPDATEs above have used it to set CdTypeCotisation.
        EnqueueDropColumn("dbo", "FAC_VERSION_LISTE_COMPTA", "CdAnnee", False)
        ' Recreated under the old key name, now on IdVersion.
        EnqueueCreatePrimaryKey("dbo.FAC_VERSION_LISTE_COMPTA", "FAC_VERSION_LISTE_COMPTA_pk", "IdVersion", "PRIMARY")
        ' Plain index on CdTypeCotisation, the column that the foreign key and the per-type
        ' procedures filter on.
        EnqueueCreateIndex("dbo.FAC_VERSION_LISTE_COMPTA", "FAC_VERSION_LISTE_COMPTA_idx", "CdTypeCotisation", "PRIMARY")
        ' Unique on CdTypeCotisation and NumVersion, so two versions with the same number under
        ' one type are refused. Existing rows must already satisfy this when the index is built.
        EnqueueCreateUniqueIndex("dbo.FAC_VERSION_LISTE_COMPTA", "FAC_VERSION_LISTE_COMPTA_uq", "CdTypeCotisation, NumVersion", "PRIMARY")
        ' The rewritten sp_getUsed_FAC_TYPE_COTISATION adds version rows to cotisation and
        ' bordereau rows in its usage count. A type with any list version therefore reports as
        ' used, and the foreign key refuses deleting it.
        EnqueueCreateForeignKey("dbo.FAC_VERSION_LISTE_COMPTA", "FAC_VERSION_LISTE_COMPTA_fk2", "CdTypeCotisation", "dbo.FAC_TYPE_COTISATION", "IdTypeCotisation", "NO ACTION", "NO ACTION")
        '   On modifie la procédure Action_FAC_VERSION_LISTE_COMPTA
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdVersion int OUTPUT," & Environment.NewLine &
                "       @CdTypeCotisation int," & Environment.NewLine &
                "       @CdOrganisme char(5)," & Environment.NewLine &
                "       @NumVersion tinyint," & Environment.NewLine &
                "       @DtEditVersion datetime," & Environment.NewLine &
                "       @Utilisateur varchar(10)," & Environment.NewLine &
                "       @Commentaire varchar(255)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            BEGIN" & Environment.NewLine &
                "            INSERT INTO dbo.FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                "                   (CdTypeCotisation," & Environment.NewLine &
                "                    CdOrganisme," & Environment.NewLine &
                "                    NumVersion," & Environment.NewLine &
                "                    DtEditVersion," & Environment.NewLine &
                "                    Utilisateur," & Environment.NewLine &
                "                    Commentaire)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@CdTypeCotisation," & Environment.NewLine &
                "                    @CdOrganisme," & Environment.NewLine &
                "                    @NumVersion," & Environment.NewLine &
                "                    @DtEditVersion," & Environment.NewLine &
                "                    @Utilisateur," & Environment.NewLine &
                "                    @Commentaire)" & Environment.NewLine &
                "            SET @IdVersion = SCOPE_IDENTITY();" & Environment.NewLine &
                "            END" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                "            SET CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
                "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                "                NumVersion=@NumVersion," & Environment.NewLine &
                "                DtEditVersion=@DtEditVersion," & Environment.NewLine &
                "                Utilisateur=@Utilisateur," & Environment.NewLine &
                "                Commentaire=@Commentaire" & Environment.NewLine &
                "            WHERE IdVersion=@IdVersion;" & Environment.NewLine &
                Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                "            WHERE IdVersion=@IdVersion;" & Environment.NewLine &
                Environment.NewLine &
                "END")
        '   On modifie la procédure qui récupère une version de la liste par son identifiant...
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_get_FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                "       @IdVersion int" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     SELECT *" & Environment.NewLine &
                "     FROM dbo.FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                "     WHERE IdVersion=@IdVersion;" & Environment.NewLine &
                "END")
        '   On créé une nouvelle procédure pour trouver une version suivant le TypeCotisation et le N°Version
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_VERSION_LISTE_COMPTA_TypeCotisationVersion" & Environment.NewLine &
                "       @CdTypeCotisation int," & Environment.NewLine &
                "       @NumVersion tinyint" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     SELECT *" & Environment.NewLine &
                "     FROM dbo.FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                "     WHERE CdTypeCotisation=@CdTypeCotisation AND NumVersion=@NumVersion" & Environment.NewLine &
                "END")
        '   On modifie la procédure pour avoir toutes les versions d'une campagne
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                "       @CdTypeCotisation int" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     SELECT *" & Environment.NewLine &
                "     FROM dbo.FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                "     WHERE CdTypeCotisation=@CdTypeCotisation ORDER BY NumVersion ASC;" & Environment.NewLine &
                "END")
        '       On modifie la procédure de récupération de nombre d'utilisation du Type de Cotisation en prenant
        '       en compte le n°version des Listes compta...
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getUsed_FAC_TYPE_COTISATION" & Environment.NewLine &
                "       @CdTypeCotisation int" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "  DECLARE @Nb AS int;" & Environment.NewLine &
                Environment.NewLine &
                "  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine &
                "           FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                "           WHERE CdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine &
                Environment.NewLine &
                "  SET @Nb= @Nb + (SELECT COUNT(*)" & Environment.NewLine &
                "           FROM dbo.FAC_BORDEREAU" & Environment.NewLine &
                "           WHERE CdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine &
                Environment.NewLine &
                "  SET @Nb= @Nb + (SELECT COUNT(*)" & Environment.NewLine &
                "           FROM dbo.FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                "           WHERE CdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine &
                Environment.NewLine &
                "  SELECT @Nb AS NbUsed;" & Environment.NewLine &
                Environment.NewLine &
                "END")
        '   On modifie la procédure qui renvoit le dernier numéro de version d'une liste compta pour le TypeCotisation...
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getmax_FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                "       @CdTypeCotisation int" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     SELECT Max(NumVersion)" & Environment.NewLine &
                "     FROM dbo.FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                "     WHERE CdTypeCotisation=@CdTypeCotisation" & Environment.NewLine &
                "END")
    End Sub

    ''' <summary>
    ''' Recreates the three views dropped at the start: V_FAC_FACTURE first, then two views that
    ''' select from it. V_FAC_FACTURE inner joins each invoice to its prestation, its organisme and
    ''' four REF_DIVERS lists: FATYFA, FAORIG, and FASTAC and FASTAL on Statut. An invoice missing
    ''' any match, including one with a NULL CdPrestation, is not shown. V_FAC_A_FACTURER keeps
    ''' uncancelled, unpaid invoices not of type 'R' and without CdDemandeFact. Those without a
    ''' cotisation must also lack DtMiseEnFact; those with one must lack DtTitre.
    ''' </summary>
    Private Sub CreateView()
        '   On créé la vue V_FAC_FACTURE avec toutes les colonnes
        EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE" & Environment.NewLine &
                "WITH SCHEMABINDING" & Environment.NewLine &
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
                "         f.DtValeur," & Environment.NewLine &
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
        '       On créée la vue V_FAC_A_FACTURER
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
                "     AND (f.TypeFacture<>'R')" & Environment.NewLine &
                "     AND (f.DtMiseEnFact Is Null)" & Environment.NewLine &
                "     AND (f.CdDemandeFact Is Null)" & Environment.NewLine &
                "     AND (f.Annule=0)" & Environment.NewLine &
                "     AND (f.TotalPaye=0))" & Environment.NewLine &
                "  OR ((f.CdComplCotisation Is Not Null)" & Environment.NewLine &
                "     AND (f.TypeFacture<>'R')" & Environment.NewLine &
                "     AND (f.CdDemandeFact Is Null)" & Environment.NewLine &
                "     AND (f.DtTitre Is Null)" & Environment.NewLine &
                "     AND (f.Annule=0)" & Environment.NewLine &
                "     AND (f.TotalPaye=0))")
        '   On créée la vue V_FAC_FACTURE_COTISATION
        EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
                "WITH SCHEMABINDING" & Environment.NewLine &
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
                "         f.DtValeur," & Environment.NewLine &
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
                "         c.CdTypeCotisation," & Environment.NewLine &
                "         c.Commentaire," & Environment.NewLine &
                "         c.Categorie," & Environment.NewLine &
                "         c.AdhEstElevage," & Environment.NewLine &
                "         c.DtEditLivreBovin," & Environment.NewLine &
                "         c.NbBovins," & Environment.NewLine &
                "         c.NbPages," & Environment.NewLine &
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
                "         c.AvecPartCaisseSolidarite" & Environment.NewLine &
                "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
                "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation;")
    End Sub

    Private Sub CreateLastElements()
        '   On créé la nouvelle requete qui sortira les statistiques "A FACTURER"...
        EnqueueWithInfo("CREATE PROCEDURE dbo.sp_ElementsAFacturerParPrestationPourAnneeOrganismeType" & Environment.NewLine &
                "       @Annee char(2)," & Environment.NewLine &
                "       @TypeFacture char(1)," & Environment.NewLine &
                "       @CdOrganisme char(5)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     DECLARE @DtDebAnnee AS datetime;" & Environment.NewLine &
                Environment.NewLine &
                "     SELECT @DtDebAnnee=('01/01/20'+@Annee);" & Environment.NewLine &
                Environment.NewLine &
                "     SELECT p.*," & Environment.NewLine &
                "            RqNb.NbFactures," & Environment.NewLine &
                "            @TypeFacture AS TypeFact," & Environment.NewLine &
                "            @Annee AS CdAnnee" & Environment.NewLine &
                "     FROM" & Environment.NewLine &
                "         (SELECT IdPrestation," & Environment.NewLine &
                "                 Count(IDFacture) AS NbFactures" & Environment.NewLine &
                "          FROM dbo.V_FAC_A_FACTURER" & Environment.NewLine &
                "          WHERE ((Annee=@Annee)" & Environment.NewLine &
                "             AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                "             AND (TypeFacture=@TypeFacture))" & Environment.NewLine &
                "          GROUP BY IdPrestation" & Environment.NewLine &
                "         ) AS RqNb" & Environment.NewLine &
                "     RIGHT JOIN" & Environment.NewLine &
                "         (SELECT *" & Environment.NewLine &
                "          FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                "          WHERE (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                "            AND ((DtDebValidite<=@DtDebAnnee) AND ((DtFinValidite IS NULL) OR (DtFinValidite>@DtDebAnnee)))" & Environment.NewLine &
                "         ) AS p" & Environment.NewLine &
                "     ON RqNb.IdPrestation = p.IdPrestation" & Environment.NewLine &
                "     ORDER BY p.CdCategorie ASC, p.CodePrestation ASC;" & Environment.NewLine &
                Environment.NewLine &
                "END")
    End Sub
End Class
End Namespace
