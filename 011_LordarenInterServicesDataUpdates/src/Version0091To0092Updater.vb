Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
  ''' <summary>
  ''' One schema upgrade step. The enqueue order matters, because later statements depend on objects
  ''' created, altered or dropped by earlier ones.
  ''' </summary>
  Friend NotInheritable Class Version0091To0092Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Passes the base class the worker returned by InterServicesDataWorker.NewInstance, a newly
    ''' built InterServicesDataChecker and the version pair. The constructor enqueues nothing
    ''' itself. Every statement of this step comes from the FillSqlCommands override, and the
    ''' private helpers are called only from there, so that override alone fixes the order of the
    ''' SQL.
    ''' </summary>
    Public Sub New()
      ' 91 and 92 are the schema versions this step moves from and to.
      MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker, 91, 92)
    End Sub

    ''' <summary>
    ''' Each helper below only enqueues SQL text, so the order of these four calls is the order in
    ''' which the statements are queued. The step expects a version 91 schema in which
    ''' FAC_MUSE_SEPA, its four procedures and muse.sp_get_MS_RIB_ForInitSEPA do not yet exist,
    ''' because CREATE TABLE and CREATE PROCEDURE fail when the name is already taken. It also
    ''' expects FAC_MUSE_TITRE, sp_getUsed_FAC_MUSE_TITRE and Action_FAC_FACTURE to exist, since the
    ''' foreign key and the ALTER PROCEDURE statements refer to them.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' Creates FAC_MUSE_SEPA before the usage procedure that counts its rows is altered.
      Create_FAC_MUSE_SEPA()
      ' The procedure reads only muse.MS_RIB, so no dependency ties it to the mandate objects on
      ' either side of it. The muse schema must already exist, because a schema-qualified CREATE
      ' PROCEDURE fails otherwise. A missing MS_RIB table would not stop the creation, since SQL
      ' Server resolves table names in a procedure body when the procedure runs. The error would
      ' only appear at the first call.
      Maj_MS_RIB()
      ' ALTER PROCEDURE fails unless sp_getUsed_FAC_MUSE_TITRE already exists. Unlike a drop
      ' followed by a create, it keeps the permissions already granted on the procedure, so
      ' callers keep their access after the upgrade.
      Maj_FAC_MUSE_TITRE()
      ' Touches no mandate object, so its position is free, but its own steps are strictly
      ' ordered. The recreated V_FAC_FACTURE must keep exposing every column that
      ' V_FAC_FACTURE_COTISATION names, for example LibStatutCourt, TotalTtcTitre or
      ' ResteAPayerTitre. If any of those is removed or renamed, the second CREATE VIEW fails.
      Maj_FAC_FACTURE()
    End Sub

    ''' <summary>
    ''' Adds the mandate table, its index and foreign key, and its access procedures. The table
    ''' comes first, since the rest refers to it.
    ''' </summary>
    Private Sub Create_FAC_MUSE_SEPA()
      ' The primary key on CdMuseTitre allows at most one mandate row per title. RefUniqueMandat
      ' carries no key here, so several titles can share one mandate reference. Iban 34 and Bic 11
      ' are the longest lengths those standards allow, and 35 is the SEPA limit for a mandate
      ' reference. French_CI_AS makes comparisons case-insensitive, so lookups by RefUniqueMandat
      ' match regardless of letter case.
      EnqueueWithInfo("CREATE TABLE dbo.FAC_MUSE_SEPA (" & Environment.NewLine _
       & "  [CdMuseTitre] int NOT NULL," & Environment.NewLine _
       & "  [Iban] varchar(34) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
       & "  [Bic] varchar(11) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
       & "  [NomBanque] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine _
       & "  [RefUniqueMandat] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
       & "  [NumRibMuse] int NOT NULL," & Environment.NewLine _
       & "  CONSTRAINT [FAC_MUSE_SEPA_pk] PRIMARY KEY CLUSTERED ([CdMuseTitre])" & Environment.NewLine _
       & "    WITH (" & Environment.NewLine _
       & "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine _
       & "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine _
       & ")" & Environment.NewLine _
       & "ON [PRIMARY]")

      ' Supports the lookups by RefUniqueMandat in sp_getcol_FAC_MUSE_SEPA_Rum and
      ' sp_getfirst_FAC_MUSE_SEPA_Rum.
      EnqueueCreateIndex("dbo.FAC_MUSE_SEPA", "FAC_MUSE_SEPA_idx", "RefUniqueMandat", "PRIMARY")

      ' NO ACTION means a FAC_MUSE_TITRE row cannot be deleted, nor its IdMuseTitre changed, while
      ' a mandate row points to it. An insert with a CdMuseTitre that has no title fails. This
      ' must run after the CREATE TABLE above.
      EnqueueCreateForeignKey("dbo.FAC_MUSE_SEPA", "FAC_MUSE_SEPA_fk", "CdMuseTitre", "dbo.FAC_MUSE_TITRE", "IdMuseTitre", "NO ACTION", "NO ACTION")

      ' @MODE picks the action. 'I' inserts a full row. 'U' rewrites every column except
      ' CdMuseTitre in the row with that key. 'D' deletes that row. Any other value runs no
      ' statement and raises no error. An 'I' for a CdMuseTitre that already has a row fails on
      ' FAC_MUSE_SEPA_pk. A 'U' or 'D' on a missing key affects zero rows without error. Moving a
      ' mandate to another title takes a 'D' followed by an 'I'. No parameter has a default, so
      ' 'D' still needs all of them supplied. A NULL @Iban, @Bic or @RefUniqueMandat makes 'I' and
      ' 'U' fail on the NOT NULL columns.
      EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_MUSE_SEPA" & Environment.NewLine _
       & "       @MODE char(1)," & Environment.NewLine _
       & "       @CdMuseTitre int," & Environment.NewLine _
       & "       @Iban varchar(34)," & Environment.NewLine _
       & "       @Bic varchar(11)," & Environment.NewLine _
       & "       @NomBanque varchar(30)," & Environment.NewLine _
       & "       @RefUniqueMandat varchar(35)," & Environment.NewLine _
       & "       @NumRibMuse int" & Environment.NewLine _
       & "AS" & Environment.NewLine _
       & "BEGIN" & Environment.NewLine _
       & "     IF (@MODE='I')" & Environment.NewLine _
       & "            BEGIN" & Environment.NewLine _
       & "            INSERT INTO dbo.FAC_MUSE_SEPA" & Environment.NewLine _
       & "                   (CdMuseTitre," & Environment.NewLine _
       & "                    Iban," & Environment.NewLine _
       & "                    Bic," & Environment.NewLine _
       & "                    NomBanque," & Environment.NewLine _
       & "                    RefUniqueMandat," & Environment.NewLine _
       & "                    NumRibMuse)" & Environment.NewLine _
       & "            VALUES" & Environment.NewLine _
       & "                   (@CdMuseTitre," & Environment.NewLine _
       & "                    @Iban," & Environment.NewLine _
       & "                    @Bic," & Environment.NewLine _
       & "                    @NomBanque," & Environment.NewLine _
       & "                    @RefUniqueMandat," & Environment.NewLine _
       & "                    @NumRibMuse);" & Environment.NewLine _
       & "            END" & Environment.NewLine _
       & "" & Environment.NewLine _
       & "     IF (@MODE='U')" & Environment.NewLine _
       & "            UPDATE dbo.FAC_MUSE_SEPA" & Environment.NewLine _
       & "            SET Iban=@Iban," & Environment.NewLine _
       & "                Bic=@Bic," & Environment.NewLine _
       & "                NomBanque=@NomBanque," & Environment.NewLine _
       & "                RefUniqueMandat=@RefUniqueMandat," & Environment.NewLine _
       & "                NumRibMuse=@NumRibMuse" & Environment.NewLine _
       & "            WHERE CdMuseTitre=@CdMuseTitre;" & Environment.NewLine _
       & "" & Environment.NewLine _
       & "     IF (@MODE='D')" & Environment.NewLine _
       & "            DELETE FROM dbo.FAC_MUSE_SEPA" & Environment.NewLine _
       & "            WHERE CdMuseTitre = @CdMuseTitre;" & Environment.NewLine _
       & "" & Environment.NewLine _
       & "END")

      ' Returns zero or one row, because CdMuseTitre is the primary key.
      EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_MUSE_SEPA" & Environment.NewLine _
       & "       @CdMuseTitre int" & Environment.NewLine _
       & "AS" & Environment.NewLine _
       & "BEGIN" & Environment.NewLine _
       & "     SELECT *" & Environment.NewLine _
       & "     FROM dbo.FAC_MUSE_SEPA" & Environment.NewLine _
       & "     WHERE CdMuseTitre=@CdMuseTitre" & Environment.NewLine _
       & "END")

      ' May return several rows, one per title sharing the reference, in no guaranteed order.
      EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_MUSE_SEPA_Rum" & Environment.NewLine _
       & "       @RefUniqueMandat varchar(35)" & Environment.NewLine _
       & "AS" & Environment.NewLine _
       & "BEGIN" & Environment.NewLine _
       & "     SELECT *" & Environment.NewLine _
       & "     FROM dbo.FAC_MUSE_SEPA" & Environment.NewLine _
       & "     WHERE RefUniqueMandat=@RefUniqueMandat" & Environment.NewLine _
       & "END")

      ' Returns the mandate row of the earliest title using this reference, ordered by Exercice
      ' then NumTitre. The inner join drops rows whose title is missing. If two titles tie on both
      ' keys, which one is returned is not fixed. There is an empty result when no row has the
      ' reference.
      EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getfirst_FAC_MUSE_SEPA_Rum" & Environment.NewLine _
       & "       @RefUniqueMandat varchar(35)" & Environment.NewLine _
       & "AS" & Environment.NewLine _
       & "BEGIN" & Environment.NewLine _
       & "     SELECT TOP(1) se.*" & Environment.NewLine _
       & "     FROM dbo.FAC_MUSE_SEPA se" & Environment.NewLine _
       & "     INNER JOIN dbo.FAC_MUSE_TITRE ti" & Environment.NewLine _
       & "     ON (se.CdMuseTitre=ti.IdMuseTitre)" & Environment.NewLine _
       & "     WHERE se.RefUniqueMandat=@RefUniqueMandat" & Environment.NewLine _
       & "     ORDER BY ti.Exercice ASC, ti.NumTitre ASC;" & Environment.NewLine _
       & "END")
    End Sub
    ''' <summary>
    ''' Adds a lookup of active bank details in muse.MS_RIB, used to set up a SEPA mandate.
    ''' </summary>
    Private Sub Maj_MS_RIB()
      ' All keys except MOPAIE must match exactly. A NULL argument matches nothing, because = NULL
      ' is never true. MOPAIE is compared with LIKE, so a pattern such as '%' accepts any payment
      ' mode, and a value without wildcards behaves as equality. Only rows with STARIB='A' are
      ' returned. Several rows can match.
      EnqueueWithInfo("CREATE PROCEDURE muse.sp_get_MS_RIB_ForInitSEPA" & Environment.NewLine _
       & "       @CdComptabilite varchar(3)," & Environment.NewLine _
       & "       @COETAB varchar(5)," & Environment.NewLine _
       & "       @NATIER varchar(1)," & Environment.NewLine _
       & "       @COTIER varchar(15)," & Environment.NewLine _
       & "       @NUIBAN varchar(34)," & Environment.NewLine _
       & "       @MOPAIE varchar(2)" & Environment.NewLine _
       & "AS" & Environment.NewLine _
       & "BEGIN" & Environment.NewLine _
       & "     SELECT * FROM muse.MS_RIB" & Environment.NewLine _
       & "     WHERE ((CdComptabilite=@CdComptabilite) AND (COETAB=@COETAB) AND (NATIER=@NATIER) AND (COTIER=@COTIER)" & Environment.NewLine _
       & "        AND (NUIBAN=@NUIBAN) AND (MOPAIE like @MOPAIE) AND (STARIB='A'));" & Environment.NewLine _
       & "END")
    End Sub

    Private Sub Maj_FAC_MUSE_TITRE()
      ' A title counts as used when it is referenced by invoices, by FAC_MUSE_RESTE, or now by
      ' mandates. Without the FAC_MUSE_SEPA count, a title linked only to a mandate would report
      ' 0. Its delete would still be rejected by FAC_MUSE_SEPA_fk. Example: 2 invoices, 0 reste
      ' rows and 1 mandate give NbUsed = 3. COUNT(*) never returns NULL, so the sum is never NULL.
      EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getUsed_FAC_MUSE_TITRE" & Environment.NewLine _
       & "       @CdMuseTitre int" & Environment.NewLine _
       & "AS" & Environment.NewLine _
       & "BEGIN" & Environment.NewLine _
       & "" & Environment.NewLine _
       & "  DECLARE @Nb AS int;" & Environment.NewLine _
       & "" & Environment.NewLine _
       & "  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine _
       & "           FROM dbo.FAC_FACTURE" & Environment.NewLine _
       & "           WHERE CdMuseTitre=@CdMuseTitre);" & Environment.NewLine _
       & "" & Environment.NewLine _
       & "  SET @Nb= @Nb + (SELECT COUNT(*)" & Environment.NewLine _
       & "           FROM dbo.FAC_MUSE_RESTE" & Environment.NewLine _
       & "           WHERE CdMuseTitre=@CdMuseTitre);" & Environment.NewLine _
       & "" & Environment.NewLine _
       & "  SET @Nb= @Nb + (SELECT COUNT(*)" & Environment.NewLine _
       & "           FROM dbo.FAC_MUSE_SEPA" & Environment.NewLine _
       & "           WHERE CdMuseTitre=@CdMuseTitre);" & Environment.NewLine _
       & "" & Environment.NewLine _
       & "  SELECT @Nb AS NbUsed;" & Environment.NewLine _
       & "" & Environment.NewLine _
       & "END")
    End Sub

    ''' <summary>
    ''' The two views are dropped first, then the column is widened, then Action_FAC_FACTURE is
    ''' restated. The views are recreated last, base view first.
    ''' </summary>
    Private Sub Maj_FAC_FACTURE()
      ' V_FAC_FACTURE is schema-bound and selects AjustementSuiteTitre, so SQL Server rejects the
      ' ALTER COLUMN below while the view exists. V_FAC_FACTURE_COTISATION is dropped first
      ' because it is itself schema-bound to V_FAC_FACTURE, which blocks dropping that view.
      EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", False)
      ' Must come after the drop of V_FAC_FACTURE_COTISATION. If the two calls are swapped, this
      ' drop fails while the dependent schema-bound view still refers to it. Both views stay
      ' absent until the two CREATE VIEW statements at the end of this method run, after the ALTER
      ' COLUMN and the procedure rewrite. Until then, any query or object that uses them by name
      ' cannot run.
      EnqueueDropView("dbo.V_FAC_FACTURE", False)

      ' decimal(9,3) holds six integer digits and three decimals, so values range from -999999.999
      ' to 999999.999. Nullability is not restated, so it follows the session's NULL default
      ' rather than being carried over from the previous definition.
      EnqueueWithInfo("ALTER TABLE [dbo].[FAC_FACTURE]" & Environment.NewLine _
       & "ALTER COLUMN [AjustementSuiteTitre] decimal(9, 3)")

      ' ALTER PROCEDURE replaces the whole body, so the full procedure is restated here. This
      ' keeps @AjustementSuiteTitre at decimal(9,3) to match the widened column. A value with more
      ' than three decimals is rounded when passed in. Modes other than I, U or D change nothing.
      EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_FACTURE" & Environment.NewLine _
       & "       @MODE char(1)," & Environment.NewLine _
       & "       @IdFacture int OUTPUT," & Environment.NewLine _
       & "       @TypeTiers int," & Environment.NewLine _
       & "       @Annee char(2)," & Environment.NewLine _
       & "       @CdOrganisme char(5)," & Environment.NewLine _
       & "       @UserCreation varchar(10)," & Environment.NewLine _
       & "       @OrigineCreation char(1)," & Environment.NewLine _
       & "       @DtMiseEnFact datetime," & Environment.NewLine _
       & "       @CdDemandeFact int," & Environment.NewLine _
       & "       @DtLimitePaiement datetime," & Environment.NewLine _
       & "       @Annule bit," & Environment.NewLine _
       & "       @DtAnnulation datetime," & Environment.NewLine _
       & "       @MotifAnnulation varchar(50)," & Environment.NewLine _
       & "       @UserAnnulation varchar(10)," & Environment.NewLine _
       & "       @SectCL varchar(3)," & Environment.NewLine _
       & "       @CdComplCotisation int," & Environment.NewLine _
       & "       @TypeFacture char(1)," & Environment.NewLine _
       & "       @CdCommande int," & Environment.NewLine _
       & "       @CdPrestation int," & Environment.NewLine _
       & "       @CdLotPaiements int," & Environment.NewLine _
       & "       @OrdreLotPaiements smallint," & Environment.NewLine _
       & "       @MoisCL varchar(6)," & Environment.NewLine _
       & "       @Observations varchar(255)," & Environment.NewLine _
       & "       @DtValeur datetime," & Environment.NewLine _
       & "       @Statut varchar(2)," & Environment.NewLine _
       & "       @BrutHT decimal(8,2)," & Environment.NewLine _
       & "       @BrutTVA decimal(8,2)," & Environment.NewLine _
       & "       @BrutTTC decimal(8,2)," & Environment.NewLine _
       & "       @RemiseHT decimal(8,2)," & Environment.NewLine _
       & "       @RemiseTVA decimal(8,2)," & Environment.NewLine _
       & "       @RemiseTTC decimal(8,2)," & Environment.NewLine _
       & "       @NetHT decimal(8,2)," & Environment.NewLine _
       & "       @NetTVA decimal(8,2)," & Environment.NewLine _
       & "       @NetTTC decimal(8,2)," & Environment.NewLine _
       & "       @TotalPaye decimal(8,2)," & Environment.NewLine _
       & "       @ResteAPayer decimal(8,2)," & Environment.NewLine _
       & "       @NbArticles int," & Environment.NewLine _
       & "       @NbPaiements int," & Environment.NewLine _
       & "       @DerniereDatePaiement datetime," & Environment.NewLine _
       & "       @DtRealisationPrestation datetime," & Environment.NewLine _
       & "       @NumDetenteur varchar(12)," & Environment.NewLine _
       & "       @CdBordereauATM int," & Environment.NewLine _
       & "       @CdMuseTitre int," & Environment.NewLine _
       & "       @AjustementSuiteTitre decimal(9,3)," & Environment.NewLine _
       & "       @TauxRemise decimal(5,3)," & Environment.NewLine _
       & "       @NumeroTiers varchar(16)," & Environment.NewLine _
       & "       @Destinataire1 varchar(38)," & Environment.NewLine _
       & "       @Destinataire2 varchar(38)," & Environment.NewLine _
       & "       @ComplAdresse varchar(38)," & Environment.NewLine _
       & "       @AdresseVoie varchar(100)," & Environment.NewLine _
       & "       @DistribSpeciale varchar(38)," & Environment.NewLine _
       & "       @CPostal varchar(10)," & Environment.NewLine _
       & "       @Commune varchar(100)," & Environment.NewLine _
       & "       @Pays varchar(100)" & Environment.NewLine _
       & "AS" & Environment.NewLine _
       & "BEGIN" & Environment.NewLine _
       & "     IF (@MODE='I')" & Environment.NewLine _
       & "            BEGIN" & Environment.NewLine _
       & "" & Environment.NewLine _
       & "     		DECLARE @NextNum smallint;" & Environment.NewLine _
       & "     		SELECT @NextNum =(SELECT Max(NumOrdre)" & Environment.NewLine _
       & "     	        	   		  FROM dbo.FAC_FACTURE" & Environment.NewLine _
       & "     				   		  WHERE ((CdOrganisme=@CdOrganisme) AND (Annee=@Annee))" & Environment.NewLine _
       & "               	             )" & Environment.NewLine _
       & "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine _
       & "" & Environment.NewLine _
       & "            INSERT INTO dbo.FAC_FACTURE" & Environment.NewLine _
       & "                   (TypeTiers," & Environment.NewLine _
       & "                    Annee," & Environment.NewLine _
       & "                    NumOrdre," & Environment.NewLine _
       & "                    CdOrganisme," & Environment.NewLine _
       & "                    DtCreation," & Environment.NewLine _
       & "                    UserCreation," & Environment.NewLine _
       & "                    OrigineCreation," & Environment.NewLine _
       & "                    DtMiseEnFact," & Environment.NewLine _
       & "                    CdDemandeFact," & Environment.NewLine _
       & "                    DtLimitePaiement," & Environment.NewLine _
       & "                    Annule," & Environment.NewLine _
       & "                    DtAnnulation," & Environment.NewLine _
       & "                    MotifAnnulation," & Environment.NewLine _
       & "                    UserAnnulation," & Environment.NewLine _
       & "                    SectCL," & Environment.NewLine _
       & "                    CdComplCotisation," & Environment.NewLine _
       & "                    TypeFacture," & Environment.NewLine _
       & "                    CdCommande," & Environment.NewLine _
       & "                    CdPrestation," & Environment.NewLine _
       & "                    CdLotPaiements," & Environment.NewLine _
       & "                    OrdreLotPaiements," & Environment.NewLine _
       & "                    MoisCL," & Environment.NewLine _
       & "                    Observations," & Environment.NewLine _
       & "                    DtValeur," & Environment.NewLine _
       & "                    Statut," & Environment.NewLine _
       & "                    BrutHT," & Environment.NewLine _
       & "                    BrutTVA," & Environment.NewLine _
       & "                    BrutTTC," & Environment.NewLine _
       & "                    RemiseHT," & Environment.NewLine _
       & "                    RemiseTVA," & Environment.NewLine _
       & "                    RemiseTTC," & Environment.NewLine _
       & "                    NetHT," & Environment.NewLine _
       & "                    NetTVA," & Environment.NewLine _
       & "                    NetTTC," & Environment.NewLine _
       & "                    TotalPaye," & Environment.NewLine _
       & "                    ResteAPayer," & Environment.NewLine _
       & "                    NbArticles," & Environment.NewLine _
       & "                    NbPaiements," & Environment.NewLine _
       & "                    DerniereDatePaiement," & Environment.NewLine _
       & "                    DtRealisationPrestation," & Environment.NewLine _
       & "                    NumDetenteur," & Environment.NewLine _
       & "                    CdBordereauATM," & Environment.NewLine _
       & "                    CdMuseTitre," & Environment.NewLine _
       & "                    AjustementSuiteTitre," & Environment.NewLine _
       & "                    TauxRemise," & Environment.NewLine _
       & "       				NumeroTiers," & Environment.NewLine _
       & "       				Destinataire1," & Environment.NewLine _
       & "       				Destinataire2," & Environment.NewLine _
       & "       				ComplAdresse," & Environment.NewLine _
       & "       				AdresseVoie," & Environment.NewLine _
       & "       				DistribSpeciale," & Environment.NewLine _
       & "       				CPostal," & Environment.NewLine _
       & "       				Commune," & Environment.NewLine _
       & "       				Pays)" & Environment.NewLine _
       & "            VALUES" & Environment.NewLine _
       & "                   (@TypeTiers," & Environment.NewLine _
       & "                    @Annee," & Environment.NewLine _
       & "                    @NextNum + 1," & Environment.NewLine _
       & "                    @CdOrganisme," & Environment.NewLine _
       & "                    GETDATE()," & Environment.NewLine _
       & "                    @UserCreation," & Environment.NewLine _
       & "                    @OrigineCreation," & Environment.NewLine _
       & "                    @DtMiseEnFact," & Environment.NewLine _
       & "                    @CdDemandeFact," & Environment.NewLine _
       & "                    @DtLimitePaiement," & Environment.NewLine _
       & "                    @Annule," & Environment.NewLine _
       & "                    @DtAnnulation," & Environment.NewLine _
       & "                    @MotifAnnulation," & Environment.NewLine _
       & "                    @UserAnnulation," & Environment.NewLine _
       & "                    @SectCL," & Environment.NewLine _
       & "                    @CdComplCotisation," & Environment.NewLine _
       & "                    @TypeFacture," & Environment.NewLine _
       & "                    @CdCommande," & Environment.NewLine _
       & "                    @CdPrestation," & Environment.NewLine _
       & "                    @CdLotPaiements," & Environment.NewLine _
       & "                    @OrdreLotPaiements," & Environment.NewLine _
       & "                    @MoisCL," & Environment.NewLine _
       & "                    @Observations," & Environment.NewLine _
       & "                    @DtValeur," & Environment.NewLine _
       & "                    @Statut," & Environment.NewLine _
       & "                    @BrutHT," & Environment.NewLine _
       & "                    @BrutTVA," & Environment.NewLine _
       & "                    @BrutTTC," & Environment.NewLine _
       & "                    @RemiseHT," & Environment.NewLine _
       & "                    @RemiseTVA," & Environment.NewLine _
       & "                    @RemiseTTC," & Environment.NewLine _
       & "                    @NetHT," & Environment.NewLine _
       & "                    @NetTVA," & Environment.NewLine _
       & "                    @NetTTC," & Environment.NewLine _
       & "                    @TotalPaye," & Environment.NewLine _
       & "                    @ResteAPayer," & Environment.NewLine _
       & "                    @NbArticles," & Environment.NewLine _
       & "                    @NbPaiements," & Environment.NewLine _
       & "                    @DerniereDatePaiement," & Environment.NewLine _
       & "                    @DtRealisationPrestation," & Environment.NewLine _
       & "                    @NumDetenteur," & Environment.NewLine _
       & "                    @CdBordereauATM," & Environment.NewLine _
       & "                    @CdMuseTitre," & Environment.NewLine _
       & "                    @AjustementSuiteTitre," & Environment.NewLine _
       & "                    @TauxRemise," & Environment.NewLine _
       & "       				@NumeroTiers," & Environment.NewLine _
       & "       				@Destinataire1," & Environment.NewLine _
       & "       				@Destinataire2," & Environment.NewLine _
       & "       				@ComplAdresse," & Environment.NewLine _
       & "       				@AdresseVoie," & Environment.NewLine _
       & "       				@DistribSpeciale," & Environment.NewLine _
       & "       				@CPostal," & Environment.NewLine _
       & "       				@Commune," & Environment.NewLine _
       & "       				@Pays);" & Environment.NewLine _
       & "            SET @IdFacture = SCOPE_IDENTITY();" & Environment.NewLine _
       & "            END" & Environment.NewLine _
       & "" & Environment.NewLine _
       & "     IF (@MODE='U')" & Environment.NewLine _
       & "            UPDATE dbo.FAC_FACTURE" & Environment.NewLine _
       & "            SET TypeTiers=@TypeTiers," & Environment.NewLine _
       & "                Annee=@Annee," & Environment.NewLine _
       & "                CdOrganisme=@CdOrganisme," & Environment.NewLine _
       & "                DtMiseEnFact=@DtMiseEnFact," & Environment.NewLine _
       & "                CdDemandeFact=@CdDemandeFact," & Environment.NewLine _
       & "                DtLimitePaiement=@DtLimitePaiement," & Environment.NewLine _
       & "                Annule=@Annule," & Environment.NewLine _
       & "                DtAnnulation=@DtAnnulation," & Environment.NewLine _
       & "                MotifAnnulation=@MotifAnnulation," & Environment.NewLine _
       & "                UserAnnulation=@UserAnnulation," & Environment.NewLine _
       & "                SectCL=@SectCL," & Environment.NewLine _
       & "                CdComplCotisation=@CdComplCotisation," & Environment.NewLine _
       & "                TypeFacture=@TypeFacture," & Environment.NewLine _
       & "                CdCommande=@CdCommande," & Environment.NewLine _
       & "                CdPrestation=@CdPrestation," & Environment.NewLine _
       & "                CdLotPaiements=@CdLotPaiements," & Environment.NewLine _
       & "                OrdreLotPaiements=@OrdreLotPaiements," & Environment.NewLine _
       & "                MoisCL=@MoisCL," & Environment.NewLine _
       & "                Observations=@Observations," & Environment.NewLine _
       & "                DtValeur=@DtValeur," & Environment.NewLine _
       & "                Statut=@Statut," & Environment.NewLine _
       & "                BrutHT=@BrutHT," & Environment.NewLine _
       & "                BrutTVA=@BrutTVA," & Environment.NewLine _
       & "                BrutTTC=@BrutTTC," & Environment.NewLine _
       & "                RemiseHT=@RemiseHT," & Environment.NewLine _
       & "                RemiseTVA=@RemiseTVA," & Environment.NewLine _
       & "                RemiseTTC=@RemiseTTC," & Environment.NewLine _
       & "                NetHT=@NetHT," & Environment.NewLine _
       & "                NetTVA=@NetTVA," & Environment.NewLine _
       & "                NetTTC=@NetTTC," & Environment.NewLine _
       & "                TotalPaye=@TotalPaye," & Environment.NewLine _
       & "                ResteAPayer=@ResteAPayer," & Environment.NewLine _
       & "                NbArticles=@NbArticles," & Environment.NewLine _
       & "                NbPaiements=@NbPaiements," & Environment.NewLine _
       & "                DerniereDatePaiement=@DerniereDatePaiement," & Environment.NewLine _
       & "                DtRealisationPrestation=@DtRealisationPrestation," & Environment.NewLine _
       & "                NumDetenteur=@NumDetenteur," & Environment.NewLine _
       & "                CdBordereauATM=@CdBordereauATM," & Environment.NewLine _
       & "                CdMuseTitre=@CdMuseTitre," & Environment.NewLine _
       & "                AjustementSuiteTitre=@AjustementSuiteTitre," & Environment.NewLine _
       & "                TauxRemise=@TauxRemise," & Environment.NewLine _
       & "       			NumeroTiers=@NumeroTiers," & Environment.NewLine _
       & "       			Destinataire1=@Destinataire1," & Environment.NewLine _
       & "       			Destinataire2=@Destinataire2," & Environment.NewLine _
       & "       			ComplAdresse=@ComplAdresse," & Environment.NewLine _
       & "       			AdresseVoie=@AdresseVoie," & Environment.NewLine _
       & "       			DistribSpeciale=@DistribSpeciale," & Environment.NewLine _
       & "       			CPostal=@CPostal," & Environment.NewLine _
       & "       			Commune=@Commune," & Environment.NewLine _
       & "       			Pays=@Pays" & Environment.NewLine _
       & "            WHERE IdFacture=@IdFacture;" & Environment.NewLine _
       & "" & Environment.NewLine _
       & "     IF (@MODE='D')" & Environment.NewLine _
       & "            DELETE FROM dbo.FAC_FACTURE" & Environment.NewLine _
       & "            WHERE IdFacture = @IdFacture;" & Environment.NewLine _
       & "" & Environment.NewLine _
       & "END")

      ' Recreated only after the column change, because SCHEMABINDING would have blocked it.
      ' SCHEMABINDING requires the two-part names used here. The INNER JOINs hide an invoice whose
      ' TypeFacture, OrigineCreation or Statut has no REF_DIVERS entry, or whose prestation or
      ' organisme is missing. Statut needs an entry under both FASTAC and FASTAL. A duplicated
      ' ValRef within one CodeRef repeats the invoice. The LEFT JOIN keeps invoices without a
      ' title, with NULL title columns.
      EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE" & Environment.NewLine _
        & "WITH SCHEMABINDING" & Environment.NewLine _
        & "AS" & Environment.NewLine _
        & "  SELECT f.IdFacture," & Environment.NewLine _
        & "         f.TypeTiers," & Environment.NewLine _
        & "         f.NumeroTiers," & Environment.NewLine _
        & "         f.NumDetenteur," & Environment.NewLine _
        & "         f.TypeFacture," & Environment.NewLine _
        & "         f.Annee," & Environment.NewLine _
        & "         f.NumOrdre," & Environment.NewLine _
        & "         f.CdOrganisme," & Environment.NewLine _
        & "         f.Destinataire1," & Environment.NewLine _
        & "         f.Destinataire2," & Environment.NewLine _
        & "         f.ComplAdresse," & Environment.NewLine _
        & "         f.AdresseVoie," & Environment.NewLine _
        & "         f.DistribSpeciale," & Environment.NewLine _
        & "         f.CPostal," & Environment.NewLine _
        & "         f.Commune," & Environment.NewLine _
        & "         f.Pays," & Environment.NewLine _
        & "         f.DtCreation," & Environment.NewLine _
        & "         f.UserCreation," & Environment.NewLine _
        & "         f.OrigineCreation," & Environment.NewLine _
        & "         f.DtMiseEnFact," & Environment.NewLine _
        & "         f.CdDemandeFact," & Environment.NewLine _
        & "         f.DtLimitePaiement," & Environment.NewLine _
        & "         f.Annule," & Environment.NewLine _
        & "         f.DtValeur," & Environment.NewLine _
        & "         f.Statut," & Environment.NewLine _
        & "         f.DtAnnulation," & Environment.NewLine _
        & "         f.MotifAnnulation," & Environment.NewLine _
        & "         f.UserAnnulation," & Environment.NewLine _
        & "         f.Observations," & Environment.NewLine _
        & "         f.SectCL," & Environment.NewLine _
        & "         f.MoisCL," & Environment.NewLine _
        & "         f.DtRealisationPrestation," & Environment.NewLine _
        & "         f.CdCommande," & Environment.NewLine _
        & "         f.CdComplCotisation," & Environment.NewLine _
        & "         f.CdPrestation," & Environment.NewLine _
        & "         f.CdLotPaiements," & Environment.NewLine _
        & "         f.OrdreLotPaiements," & Environment.NewLine _
        & "         p.CodePrestation," & Environment.NewLine _
        & "         p.CdCategorie AS CategoriePrestation," & Environment.NewLine _
        & "         p.LibPrestation," & Environment.NewLine _
        & "         RF_FATYFA.LibRef AS LibTypeFacture," & Environment.NewLine _
        & "         RF_FAORIG.LibRef AS LibOrigineCreation," & Environment.NewLine _
        & "         RF_FASTAL.LibRef AS LibStatutLong," & Environment.NewLine _
        & "         RF_FASTAC.LibRef AS LibStatutCourt," & Environment.NewLine _
        & "         o.CodeComptabilite," & Environment.NewLine _
        & "         o.LibelleCourt AS LibOrganismeNomCourt," & Environment.NewLine _
        & "         o.LibelleLong AS LibOrganismeNomLong," & Environment.NewLine _
        & "         f.NbArticles," & Environment.NewLine _
        & "         f.BrutHT," & Environment.NewLine _
        & "         f.BrutTVA," & Environment.NewLine _
        & "         f.BrutTTC," & Environment.NewLine _
        & "         f.RemiseHT," & Environment.NewLine _
        & "         f.RemiseTVA," & Environment.NewLine _
        & "         f.RemiseTTC," & Environment.NewLine _
        & "         f.NetHT," & Environment.NewLine _
        & "         f.NetTVA," & Environment.NewLine _
        & "         f.NetTTC," & Environment.NewLine _
        & "         f.NbPaiements," & Environment.NewLine _
        & "         f.DerniereDatePaiement," & Environment.NewLine _
        & "         f.TotalPaye," & Environment.NewLine _
        & "         f.ResteAPayer," & Environment.NewLine _
        & "         f.CdBordereauATM," & Environment.NewLine _
        & "         f.CdMuseTitre," & Environment.NewLine _
        & "         f.AjustementSuiteTitre," & Environment.NewLine _
        & "         tit.CdComptabilite," & Environment.NewLine _
        & "         tit.Exercice," & Environment.NewLine _
        & "         tit.DtTitre," & Environment.NewLine _
        & "         tit.NumTitre," & Environment.NewLine _
        & "         tit.ResteAPayer AS ResteAPayerTitre," & Environment.NewLine _
        & "         tit.TotalTTC AS TotalTtcTitre," & Environment.NewLine _
        & "         tit.DtDerniereRelance," & Environment.NewLine _
        & "         tit.NiveauRelance" & Environment.NewLine _
        & "  FROM ((((((dbo.FAC_FACTURE f" & Environment.NewLine _
        & "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FATYFA') AS RF_FATYFA ON f.TypeFacture = RF_FATYFA.ValRef)" & Environment.NewLine _
        & "  INNER JOIN dbo.FAC_PRESTATIONS p ON f.CdPrestation = p.IdPrestation)" & Environment.NewLine _
        & "  LEFT JOIN dbo.FAC_MUSE_TITRE tit ON f.CdMuseTitre = tit.IdMuseTitre)" & Environment.NewLine _
        & "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FAORIG') AS RF_FAORIG ON f.OrigineCreation = RF_FAORIG.ValRef)" & Environment.NewLine _
        & "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAC') AS RF_FASTAC ON f.Statut = RF_FASTAC.ValRef)" & Environment.NewLine _
        & "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAL') AS RF_FASTAL ON f.Statut = RF_FASTAL.ValRef)" & Environment.NewLine _
        & "  INNER JOIN dbo.REF_ORGANISME o ON f.CdOrganisme = o.IdOrganisme;")

      ' Must be created after V_FAC_FACTURE, which it selects from under SCHEMABINDING. Only
      ' invoices with a matching FAC_COMPL_COTISATION row appear.
      EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine _
        & "WITH SCHEMABINDING" & Environment.NewLine _
        & "AS" & Environment.NewLine _
        & "  SELECT f.IdFacture," & Environment.NewLine _
        & "         f.TypeTiers," & Environment.NewLine _
        & "         f.NumeroTiers," & Environment.NewLine _
        & "         f.NumDetenteur," & Environment.NewLine _
        & "         f.TypeFacture," & Environment.NewLine _
        & "         f.Annee," & Environment.NewLine _
        & "         f.NumOrdre," & Environment.NewLine _
        & "         f.CdOrganisme," & Environment.NewLine _
        & "         f.Destinataire1," & Environment.NewLine _
        & "         f.Destinataire2," & Environment.NewLine _
        & "         f.ComplAdresse," & Environment.NewLine _
        & "         f.AdresseVoie," & Environment.NewLine _
        & "         f.DistribSpeciale," & Environment.NewLine _
        & "         f.CPostal," & Environment.NewLine _
        & "         f.Commune," & Environment.NewLine _
        & "         f.Pays," & Environment.NewLine _
        & "         f.DtCreation," & Environment.NewLine _
        & "         f.UserCreation," & Environment.NewLine _
        & "         f.OrigineCreation," & Environment.NewLine _
        & "         f.DtMiseEnFact," & Environment.NewLine _
        & "         f.CdDemandeFact," & Environment.NewLine _
        & "         f.DtLimitePaiement," & Environment.NewLine _
        & "         f.Annule," & Environment.NewLine _
        & "         f.DtValeur," & Environment.NewLine _
        & "         f.Statut," & Environment.NewLine _
        & "         f.DtAnnulation," & Environment.NewLine _
        & "         f.MotifAnnulation," & Environment.NewLine _
        & "         f.UserAnnulation," & Environment.NewLine _
        & "         f.Observations," & Environment.NewLine _
        & "         f.SectCL," & Environment.NewLine _
        & "         f.MoisCL," & Environment.NewLine _
        & "         f.DtRealisationPrestation," & Environment.NewLine _
        & "         f.CdCommande," & Environment.NewLine _
        & "         f.CdComplCotisation," & Environment.NewLine _
        & "         f.CdPrestation," & Environment.NewLine _
        & "         f.CdLotPaiements," & Environment.NewLine _
        & "         f.OrdreLotPaiements," & Environment.NewLine _
        & "         f.CodePrestation," & Environment.NewLine _
        & "         f.CategoriePrestation," & Environment.NewLine _
        & "         f.LibPrestation," & Environment.NewLine _
        & "         f.LibTypeFacture," & Environment.NewLine _
        & "         f.LibOrigineCreation," & Environment.NewLine _
        & "         f.LibStatutLong," & Environment.NewLine _
        & "         f.LibStatutCourt," & Environment.NewLine _
        & "         f.CodeComptabilite," & Environment.NewLine _
        & "         f.LibOrganismeNomCourt," & Environment.NewLine _
        & "         f.LibOrganismeNomLong," & Environment.NewLine _
        & "         f.NbArticles," & Environment.NewLine _
        & "         f.BrutHT," & Environment.NewLine _
        & "         f.BrutTVA," & Environment.NewLine _
        & "         f.BrutTTC," & Environment.NewLine _
        & "         f.RemiseHT," & Environment.NewLine _
        & "         f.RemiseTVA," & Environment.NewLine _
        & "         f.RemiseTTC," & Environment.NewLine _
        & "         f.NetHT," & Environment.NewLine _
        & "         f.NetTVA," & Environment.NewLine _
        & "         f.NetTTC," & Environment.NewLine _
        & "         f.NbPaiements," & Environment.NewLine _
        & "         f.DerniereDatePaiement," & Environment.NewLine _
        & "         f.TotalPaye," & Environment.NewLine _
        & "         f.ResteAPayer," & Environment.NewLine _
        & "         f.CdBordereauATM," & Environment.NewLine _
        & "         f.CdMuseTitre," & Environment.NewLine _
        & "         f.AjustementSuiteTitre," & Environment.NewLine _
        & "         f.CdComptabilite," & Environment.NewLine _
        & "         f.Exercice," & Environment.NewLine _
        & "         f.DtTitre," & Environment.NewLine _
        & "         f.NumTitre," & Environment.NewLine _
        & "         f.TotalTtcTitre," & Environment.NewLine _
        & "         f.ResteAPayerTitre," & Environment.NewLine _
        & "         f.DtDerniereRelance," & Environment.NewLine _
        & "         f.NiveauRelance," & Environment.NewLine _
        & "         c.CdTypeCotisation," & Environment.NewLine _
        & "         c.Commentaire," & Environment.NewLine _
        & "         c.Categorie," & Environment.NewLine _
        & "         c.AdhNotifElectronique," & Environment.NewLine _
        & "         c.DtEditLivreBovin," & Environment.NewLine _
        & "         c.NbBovins," & Environment.NewLine _
        & "         c.NbPagesLivreBovin," & Environment.NewLine _
        & "         c.NbMvtPapier," & Environment.NewLine _
        & "         c.NbMvtElectronique," & Environment.NewLine _
        & "         c.NbMvtIgnore," & Environment.NewLine _
        & "         (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)) AS NbMvtTotal," & Environment.NewLine _
        & "         (CASE (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0))" & Environment.NewLine _
        & "          WHEN 0" & Environment.NewLine _
        & "          THEN 0" & Environment.NewLine _
        & "          ELSE CONVERT(decimal(5,0),ISNULL(c.NbMvtElectronique,0)) / CONVERT(decimal(5,0),(ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)))" & Environment.NewLine _
        & "          END) AS TauxNotifElectronique," & Environment.NewLine _
        & "         c.AvecRemise," & Environment.NewLine _
        & "         c.QuantiteRemise," & Environment.NewLine _
        & "         c.AvecRemiseNotifElectronique," & Environment.NewLine _
        & "         c.AvecPartASDA," & Environment.NewLine _
        & "         c.AvecPartGDS," & Environment.NewLine _
        & "         c.AvecPartFDSEA," & Environment.NewLine _
        & "         c.AvecPartEDE," & Environment.NewLine _
        & "         c.AvecPartCaisseSolidarite," & Environment.NewLine _
        & "         c.AvecRemboursementN98," & Environment.NewLine _
        & "         c.NbTotalN98," & Environment.NewLine _
        & "         c.NbRemboursementN98," & Environment.NewLine _
        & "         c.AvecCvoBovins," & Environment.NewLine _
        & "         c.UbeVache," & Environment.NewLine _
        & "         c.UbeAutreBovins," & Environment.NewLine _
        & "         c.AvecForfaitBovins," & Environment.NewLine _
        & "         c.AvecNbBovins," & Environment.NewLine _
        & "         c.AvecForfaitOC," & Environment.NewLine _
        & "         c.AvecForfaitCvoOC," & Environment.NewLine _
        & "         c.AvecCvoOvins," & Environment.NewLine _
        & "         c.AvecCvoCaprins," & Environment.NewLine _
        & "         c.AnneeRecensementOC," & Environment.NewLine _
        & "         c.OvinsLaitReproducteurs," & Environment.NewLine _
        & "         c.OvinsViandeReproducteurs," & Environment.NewLine _
        & "         c.CaprinsLaitReproducteurs," & Environment.NewLine _
        & "         c.CaprinsViandeReproducteurs," & Environment.NewLine _
        & "         c.OvinsEngraissesAnneePassee," & Environment.NewLine _
        & "         c.CaprinsEngraissesAnneePassee," & Environment.NewLine _
        & "         c.ModeNbBovins," & Environment.NewLine _
        & "         c.AvecAboNotifElec," & Environment.NewLine _
        & "         c.EstAboEstElevageBovin," & Environment.NewLine _
        & "         c.EstAboEstElevageOvin," & Environment.NewLine _
        & "         c.EstAboSiteNeutreBovin," & Environment.NewLine _
        & "         c.EstAboSiteNeutreOvin," & Environment.NewLine _
        & "         c.EstAboFTP," & Environment.NewLine _
        & "         c.AvecAboCPB," & Environment.NewLine _
        & "         c.AvecDocCircOC," & Environment.NewLine _
        & "         c.NbDocCircOC," & Environment.NewLine _
        & "         c.CdTransfertDetteAtm," & Environment.NewLine _
        & "         c.AvecForfaitElevageBovin," & Environment.NewLine _
        & "         c.AvecForfaitElevageBovinGDS," & Environment.NewLine _
        & "         c.AvecForfaitElevageVolaille," & Environment.NewLine _
        & "         c.AvecCvoVolaille," & Environment.NewLine _
        & "         c.AvecPartCaisseSolidarite2," & Environment.NewLine _
        & "         c.AvecFactBouclesN10," & Environment.NewLine _
        & "         c.NbBouclesN10HDX," & Environment.NewLine _
        & "         c.NbBouclesN10FDX," & Environment.NewLine _
        & "         c.AvecFactBouclesR2Elec," & Environment.NewLine _
        & "         c.NbBouclesR2HDX," & Environment.NewLine _
        & "         c.NbBouclesR2FDX," & Environment.NewLine _
        & "         ISNULL(vol.NbElements, 0) AS NbElementsVolaille" & Environment.NewLine _
        & "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine _
        & "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine _
        & "  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & Environment.NewLine _
        & "             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine _
        & "             GROUP BY CdComplCotisation) vol" & Environment.NewLine _
        & "  ON vol.CdComplCotisation = c.IdComplCotisation;")

    End Sub
  End Class
End Namespace
