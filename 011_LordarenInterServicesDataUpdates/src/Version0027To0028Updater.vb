Option Explicit On

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Moves the invoicing schema from version 27 to 28. It adds a nullable DtRealisationPrestation
''' column to invoices and orders, makes both save procedures write it, and exposes it through the
''' invoice views. The statements depend on each other, so the order in FillSqlCommands is part of
''' the upgrade.
''' </summary>
Friend NotInheritable Class Version0027To0028Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' Takes no arguments, so every instance is set up the same way. The base class receives three
    ''' things: the worker returned by the shared InterServicesDataWorker.NewInstance member, a new
    ''' InterServicesDataChecker built here for this instance only, and the fixed version pair. The
    ''' class stores no fields of its own. All of its upgrade work is in FillSqlCommands, which
    ''' queues the statements in dependency order. A caller cannot supply a different worker,
    ''' checker or version range without changing this call.
    ''' </summary>
    Public Sub New()
        ' The two integers are the source and target versions of this step and must stay 27 and 28
        ' to match the class name.
        MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 27, 28)
    End Sub

    ''' <summary>
    ''' Order is required. The columns come first because the procedures and views below name them.
    ''' The two dependent views are dropped before V_FAC_FACTURE is altered and created again only
    ''' afterwards. Each procedure or view statement is queued as its own command, because SQL
    ''' Server requires CREATE/ALTER PROCEDURE and CREATE/ALTER VIEW to be the first statement of a
    ''' batch.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        ' The column is nullable with no default, so every existing invoice gets NULL and no
        ' completion date is back-filled. This must run before the procedure and view changes:
        ' ALTER PROCEDURE and ALTER VIEW against an existing table fail to compile if a listed
        ' column does not exist. Adding a column is allowed even though V_FAC_FACTURE is
        ' schema-bound to this table, because the binding only protects the columns the view
        ' names.
        Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD DtRealisationPrestation datetime NULL;")

        ' Same change for orders: nullable, no default, existing rows read NULL. It has to precede
        ' the ALTER of Action_FAC_CDE_COMMANDE, whose INSERT and UPDATE name this column.
        Enqueue("ALTER TABLE dbo.FAC_CDE_COMMANDE ADD DtRealisationPrestation datetime NULL;")

        ' @DtRealisationPrestation is added with no default value. Every caller must now pass it,
        ' sending DBNull when there is no date, or SQL Server rejects the call for a missing
        ' parameter. @MODE 'I' inserts and returns the new key in @IdFacture through
        ' SCOPE_IDENTITY(). 'U' overwrites every listed column of the row with that key, so
        ' passing NULL for the date clears a stored value. 'D' deletes that row. Any other mode
        ' value does nothing and raises no error, and 'U' or 'D' on a key that does not exist
        ' affects zero rows silently. DtCreation is always set by GETDATE() on insert. DtCreation,
        ' UserCreation and OrigineCreation are absent from the UPDATE, so they keep their
        ' insert-time values. The decimal(8,2) amounts hold at most 999999.99; passing 1000000.00
        ' fails with an arithmetic overflow before any row is written.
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
                        "       @DerniereDatePaiement datetime," & Environment.NewLine &
                        "       @DtRealisationPrestation datetime" & Environment.NewLine &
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
                        "                    DerniereDatePaiement," & Environment.NewLine &
                        "                    DtRealisationPrestation)" & Environment.NewLine &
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
                        "                    @DerniereDatePaiement," & Environment.NewLine &
                        "                    @DtRealisationPrestation);" & Environment.NewLine &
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
                        "                DerniereDatePaiement=@DerniereDatePaiement," & Environment.NewLine &
                        "                DtRealisationPrestation=@DtRealisationPrestation" & Environment.NewLine &
                        "            WHERE IdFacture=@IdFacture;" & Environment.NewLine &
                        Environment.NewLine &
                        "     IF (@MODE='D')" & Environment.NewLine &
                        "            DELETE FROM dbo.FAC_FACTURE" & Environment.NewLine &
                        "            WHERE IdFacture = @IdFacture;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")

        ' Same contract for orders. The new @DtRealisationPrestation has no default and must
        ' always be supplied, NULL included. 'I' inserts, stamps DtCreation with GETDATE() and
        ' returns the key in @IdCommande. 'U' overwrites all listed columns of that order,
        ' including clearing the date when NULL is passed. 'D' deletes it. Other modes do nothing.
        ' DtCreation is not in the UPDATE, so it keeps its insert-time value. @NumCommande is
        ' smallint, limited to 32767.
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
                        "       @DtValeur datetime," & Environment.NewLine &
                        "       @DtRealisationPrestation datetime" & Environment.NewLine &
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
                        "                    DtValeur," & Environment.NewLine &
                        "                    DtRealisationPrestation)" & Environment.NewLine &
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
                        "                    @DtValeur," & Environment.NewLine &
                        "                    @DtRealisationPrestation);" & Environment.NewLine &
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
                        "                DtValeur=@DtValeur," & Environment.NewLine &
                        "                DtRealisationPrestation=@DtRealisationPrestation" & Environment.NewLine &
                        "            WHERE IdCommande=@IdCommande;" & Environment.NewLine &
                        Environment.NewLine &
                        "     IF (@MODE='D')" & Environment.NewLine &
                        "            DELETE FROM dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                        "            WHERE IdCommande = @IdCommande;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")

        ' This view is created WITH SCHEMABINDING over dbo.V_FAC_FACTURE. SQL Server refuses to
        ' alter a view that a schema-bound view depends on, so it has to go before the ALTER VIEW
        ' below and is created again afterwards.
        EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", True)

        ' Dropped for the same reason: it is schema-bound to dbo.V_FAC_FACTURE. Leaving it in
        ' place makes the ALTER VIEW below fail.
        EnqueueDropView("dbo.V_FAC_A_FACTURER", True)

        ' DtRealisationPrestation is exposed here, and the two views created afterwards read it
        ' through this view. Because of SCHEMABINDING, every object must be named with its schema
        ' (dbo.) and columns must be listed explicitly; SELECT * is rejected. All joins are INNER.
        ' An invoice is therefore left out when its TypeFacture, OrigineCreation or Statut has no
        ' matching REF_DIVERS value under the given CodeRef, or when its CdPrestation or
        ' CdOrganisme has no matching row. A NULL in any of those columns also drops the invoice.
        ' If a CodeRef holds the same ValRef twice, the invoice appears once per match. Statut is
        ' joined twice, once for the short label and once for the long one.
        EnqueueWithInfo("ALTER VIEW dbo.V_FAC_FACTURE" & Environment.NewLine &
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

        ' Must be created after the ALTER above, because schema binding captures the view's
        ' definition at creation time. An invoice is still to be billed when its type is not 'R',
        ' no billing request is attached, it is not cancelled and nothing has been paid. Invoices
        ' without CdComplCotisation also need DtMiseEnFact to be NULL, and those with one need
        ' DtTitre to be NULL. For example, an invoice with no complement, DtMiseEnFact NULL,
        ' Annule 0 and TotalPaye 0 is listed. The same invoice with TotalPaye 12.50 is not. A
        ' prestation appears once for each qualifying invoice. Invoices already missing from
        ' V_FAC_FACTURE because of its inner joins can never appear here.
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

        ' Created last, over the altered V_FAC_FACTURE, so it also carries
        ' DtRealisationPrestation. Every f column here must exist under the same name in
        ' V_FAC_FACTURE; renaming one there makes this CREATE fail. The inner join keeps only
        ' invoices whose CdComplCotisation matches a FAC_COMPL_COTISATION row. An invoice with a
        ' NULL or unmatched CdComplCotisation is omitted.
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
End Class
End Namespace
