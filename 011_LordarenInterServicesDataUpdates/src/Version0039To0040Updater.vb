Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates

     ''' <summary>
     ''' Moves the InterServices database from schema version 39 to 40 by queueing statements in
     ''' FillSqlCommands; the class keeps no fields of its own. The step has four parts. It adds
     ''' EstCVO to FAC_REFERENCE_ARTICLES and passes it through that table's action procedure. It
     ''' creates FAC_BORDEREAU_ATM with its get, max, list, action and usage procedures. It links
     ''' FAC_BORDEREAU and FAC_FACTURE to that table by CdBordereauATM. It rebuilds the three
     ''' invoice views so they expose the new column. The class is Friend and NotInheritable, so it
     ''' is built and used only inside this assembly and cannot be extended.
     ''' </summary>
     Friend NotInheritable Class Version0039To0040Updater
          Inherits SqlServer.BaseSqlServerUpdater


          ''' <summary>
          ''' 39 and 40 are the schema versions this step moves from and to.
          ''' </summary>
          Public Sub New()
               ' The arguments are positional, so their meaning comes from the order of the base
               ' constructor's parameters, not from any names here. The worker is obtained from
               ' InterServicesDataWorker.NewInstance() and the checker is constructed on this
               ' line, so each updater instance gets its own InterServicesDataChecker object. The
               ' constructor does nothing else. Every statement this version applies comes from
               ' FillSqlCommands, which the base class invokes. The two integers must stay
               ' consecutive with the neighbouring updaters so that the chain of versions has no
               ' gap or overlap.
               MyBase.New(InterServicesDataWorker.NewInstance(), _
                          New InterServicesDataChecker(), _
                          39, 40)
          End Sub


          ''' <summary>
          ''' The statements run in the order they are queued, and that order carries dependencies.
          ''' Columns come before the procedures that name them, FAC_BORDEREAU_ATM comes before both
          ''' foreign keys, and views are dropped before being recreated.
          ''' </summary>
          Protected Overrides Sub FillSqlCommands()

               ' The column must exist before Action_FAC_REFERENCE_ARTICLES is altered to
               ' reference it. Otherwise the procedure fails to compile against the existing
               ' table. DEFAULT 0 lets NOT NULL be added to a table that already has rows, and
               ' those rows get 0.
               Enqueue("ALTER TABLE [dbo].[FAC_REFERENCE_ARTICLES] ADD [EstCVO] bit DEFAULT 0 NOT NULL;")

               ' @EstCVO has no default value. Any existing caller that does not pass it fails
               ' once this version is applied. Mode 'U' matches on IdReference, CdCategorie and
               ' CdOrganisme and writes those same values back, so it cannot change the key of an
               ' article. A @MODE other than 'I', 'U' or 'D' does nothing.
               EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_REFERENCE_ARTICLES" & Environment.NewLine & _
                               "       @MODE char(1)," & Environment.NewLine & _
                               "       @IdReference varchar(10)," & Environment.NewLine & _
                               "       @CdCategorie varchar(5)," & Environment.NewLine & _
                               "       @CdOrganisme char(5)," & Environment.NewLine & _
                               "       @LibReference varchar(50)," & Environment.NewLine & _
                               "       @RefFournisseur varchar(20)," & Environment.NewLine & _
                               "       @EstCVO bit" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & _
                               "     IF (@MODE='I')" & Environment.NewLine & _
                               "            BEGIN" & Environment.NewLine & _
                               "            INSERT INTO dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine & _
                               "                   (IdReference," & Environment.NewLine & _
                               "                    CdCategorie," & Environment.NewLine & _
                               "                    CdOrganisme," & Environment.NewLine & _
                               "                    LibReference," & Environment.NewLine & _
                               "                    RefFournisseur," & Environment.NewLine & _
                               "                    EstCVO)" & Environment.NewLine & _
                               "            VALUES" & Environment.NewLine & _
                               "                   (@IdReference," & Environment.NewLine & _
                               "                    @CdCategorie," & Environment.NewLine & _
                               "                    @CdOrganisme," & Environment.NewLine & _
                               "                    @LibReference," & Environment.NewLine & _
                               "                    @RefFournisseur," & Environment.NewLine & _
                               "                    @EstCVO);" & Environment.NewLine & _
                               "            END" & Environment.NewLine & Environment.NewLine & _
                               "     IF (@MODE='U')" & Environment.NewLine & _
                               "            UPDATE dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine & _
                               "            SET IdReference=@IdReference," & Environment.NewLine & _
                               "                CdCategorie=@CdCategorie," & Environment.NewLine & _
                               "                CdOrganisme=@CdOrganisme," & Environment.NewLine & _
                               "                LibReference=@LibReference," & Environment.NewLine & _
                               "                RefFournisseur=@RefFournisseur," & Environment.NewLine & _
                               "                EstCVO=@EstCVO" & Environment.NewLine & _
                               "            WHERE (IdReference=@IdReference) AND (CdCategorie=@CdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine & Environment.NewLine & _
                               "     IF (@MODE='D')" & Environment.NewLine & _
                               "            DELETE FROM dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine & _
                               "            WHERE (IdReference=@IdReference) AND (CdCategorie=@CdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine & Environment.NewLine & _
                               "END")

               ' IDBordereauATM is an identity key, so callers never supply it on insert. NumOrdre
               ' is tinyint, so a value outside 0 to 255 is rejected. DtValidation and Description
               ' may stay NULL.
               EnqueueWithInfo("CREATE TABLE [dbo].[FAC_BORDEREAU_ATM] (" & Environment.NewLine & _
                               "  [IDBordereauATM] int IDENTITY(1, 1) NOT NULL," & Environment.NewLine & _
                               "  [CdOrganisme] char(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                               "  [AnneeCompta] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                               "  [NumOrdre] tinyint NOT NULL," & Environment.NewLine & _
                               "  [DtCreation] datetime NOT NULL," & Environment.NewLine & _
                               "  [DtValidation] datetime NULL," & Environment.NewLine & _
                               "  [Description] varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                               "  CONSTRAINT [FAC_BORDEREAU_ATM_pk] PRIMARY KEY CLUSTERED ([IDBordereauATM])" & Environment.NewLine & _
                               ")" & Environment.NewLine & _
                               "ON [PRIMARY]")

               ' FAC_BORDEREAU_ATM must already exist when this key is added, which is why it is
               ' created first. With NO ACTION, deleting or renumbering a slip that a
               ' FAC_BORDEREAU row still references is rejected.
               EnqueueWithInfo("ALTER TABLE [dbo].[FAC_BORDEREAU]" & Environment.NewLine & _
                               "ADD CONSTRAINT [FAC_BORDEREAU_fk3] FOREIGN KEY ([CdBordereauATM])" & Environment.NewLine & _
                               "  REFERENCES [dbo].[FAC_BORDEREAU_ATM] ([IDBordereauATM])" & Environment.NewLine & _
                               "  ON UPDATE NO ACTION" & Environment.NewLine & _
                               "  ON DELETE NO ACTION")

               ' Numbering is scoped by accounting code and year, not by organism. Slips of every
               ' organism that shares the same CodeComptabilite draw from one sequence. With no
               ' matching slip, the procedure returns a single row holding NULL rather than no
               ' row.
               EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getmax_FAC_BORDEREAU_ATM" & Environment.NewLine & _
                               "       @CdComptabilite varchar(3)," & Environment.NewLine & _
                               "       @AnneeCompta char(2)" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & _
                               "     SELECT Max(b.NumOrdre)" & Environment.NewLine & _
                               "     FROM dbo.FAC_BORDEREAU_ATM b" & Environment.NewLine & _
                               "     INNER JOIN dbo.REF_ORGANISME o" & Environment.NewLine & _
                               "     ON b.CdOrganisme=o.IdOrganisme" & Environment.NewLine & _
                               "     WHERE ((b.AnneeCompta=@AnneeCompta) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine & _
                               "END")


               ' On mode 'I' any incoming @IDBordereauATM is ignored and replaced by
               ' SCOPE_IDENTITY(), the identity generated by this insert. Modes 'U' and 'D' locate
               ' the row by @IDBordereauATM alone. DtCreation is taken from the caller, unlike on
               ' FAC_FACTURE, and mode 'U' overwrites it.
               EnqueueWithInfo("CREATE PROCEDURE dbo.[Action_FAC_BORDEREAU_ATM]" & Environment.NewLine & _
                               "       @MODE char(1)," & Environment.NewLine & _
                               "       @IDBordereauATM int OUTPUT," & Environment.NewLine & _
                               "       @CdOrganisme char(5)," & Environment.NewLine & _
                               "       @AnneeCompta char(2)," & Environment.NewLine & _
                               "       @NumOrdre tinyint," & Environment.NewLine & _
                               "       @DtCreation datetime," & Environment.NewLine & _
                               "       @DtValidation datetime," & Environment.NewLine & _
                               "       @Description varchar(255)" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & _
                               "     IF (@MODE='I')" & Environment.NewLine & _
                               "            BEGIN" & Environment.NewLine & _
                               "            INSERT INTO dbo.FAC_BORDEREAU_ATM" & Environment.NewLine & _
                               "                   (CdOrganisme," & Environment.NewLine & _
                               "                    AnneeCompta," & Environment.NewLine & _
                               "                    NumOrdre," & Environment.NewLine & _
                               "                    DtCreation," & Environment.NewLine & _
                               "                    DtValidation," & Environment.NewLine & _
                               "                    Description)" & Environment.NewLine & _
                               "            VALUES" & Environment.NewLine & _
                               "                   (@CdOrganisme," & Environment.NewLine & _
                               "                    @AnneeCompta," & Environment.NewLine & _
                               "                    @NumOrdre," & Environment.NewLine & _
                               "                    @DtCreation," & Environment.NewLine & _
                               "                    @DtValidation," & Environment.NewLine & _
                               "                    @Description);" & Environment.NewLine & _
                               "            SET @IDBordereauATM = SCOPE_IDENTITY();" & Environment.NewLine & _
                               "            END" & Environment.NewLine & Environment.NewLine & _
                               "     IF (@MODE='U')" & Environment.NewLine & _
                               "            UPDATE dbo.FAC_BORDEREAU_ATM" & Environment.NewLine & _
                               "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine & _
                               "                AnneeCompta=@AnneeCompta," & Environment.NewLine & _
                               "                NumOrdre=@NumOrdre," & Environment.NewLine & _
                               "                DtCreation=@DtCreation," & Environment.NewLine & _
                               "                DtValidation=@DtValidation," & Environment.NewLine & _
                               "                Description=@Description" & Environment.NewLine & _
                               "            WHERE IDBordereauATM=@IDBordereauATM;" & Environment.NewLine & Environment.NewLine & _
                               "     IF (@MODE='D')" & Environment.NewLine & _
                               "            DELETE FROM dbo.FAC_BORDEREAU_ATM" & Environment.NewLine & _
                               "            WHERE IDBordereauATM = @IDBordereauATM;" & Environment.NewLine & Environment.NewLine & _
                               "END")

               ' The procedure returns no row when the ID does not exist.
               EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_BORDEREAU_ATM" & Environment.NewLine & _
                               "       @IDBordereauATM int" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & _
                               "     SELECT *" & Environment.NewLine & _
                               "     FROM dbo.FAC_BORDEREAU_ATM" & Environment.NewLine & _
                               "     WHERE IDBordereauATM=@IDBordereauATM" & Environment.NewLine & _
                               "END")

               ' Rows come back highest NumOrdre first. The filter is on CdOrganisme, unlike
               ' sp_getmax_FAC_BORDEREAU_ATM, which filters on the accounting code.
               EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_BORDEREAU_ATM" & Environment.NewLine & _
                               "       @CdOrganisme char(5)," & Environment.NewLine & _
                               "       @AnneeCompta char(2)" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & _
                               "     SELECT *" & Environment.NewLine & _
                               "     FROM dbo.FAC_BORDEREAU_ATM" & Environment.NewLine & _
                               "     WHERE ((CdOrganisme=@CdOrganisme) AND (AnneeCompta=@AnneeCompta)) ORDER BY NumOrdre DESC" & Environment.NewLine & _
                               "END")

               ' The column is nullable, so existing invoices start with no slip. It must be added
               ' before Action_FAC_FACTURE, FAC_FACTURE_fk7 and the rebuilt views, because all of
               ' them reference it.
               Enqueue("ALTER TABLE [dbo].[FAC_FACTURE] ADD [CdBordereauATM] int NULL;")

               ' @CdBordereauATM has no default, and neither does any other parameter, so every
               ' caller must now pass it. The value must be NULL or an existing IDBordereauATM
               ' once FAC_FACTURE_fk7 is in place. Mode 'U' overwrites every listed column, so
               ' passing NULL unlinks the invoice from its slip. DtCreation is set by GETDATE() on
               ' insert and is left out of the update, so callers can neither supply it nor change
               ' it.
               EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_FACTURE" & Environment.NewLine & _
                               "       @MODE char(1)," & Environment.NewLine & _
                               "       @IdFacture int OUTPUT," & Environment.NewLine & _
                               "       @TypeTiers int," & Environment.NewLine & _
                               "       @CpTiers char(2)," & Environment.NewLine & _
                               "       @NumTiers char(8)," & Environment.NewLine & _
                               "       @Annee char(2)," & Environment.NewLine & _
                               "       @NumOrdre smallint," & Environment.NewLine & _
                               "       @Civilite varchar(4)," & Environment.NewLine & _
                               "       @Nom varchar(30)," & Environment.NewLine & _
                               "       @Adresse varchar(30)," & Environment.NewLine & _
                               "       @Adresse2 varchar(30)," & Environment.NewLine & _
                               "       @CodePostal char(5)," & Environment.NewLine & _
                               "       @Ville varchar(30)," & Environment.NewLine & _
                               "       @CdOrganisme char(5)," & Environment.NewLine & _
                               "       @UserCreation varchar(10)," & Environment.NewLine & _
                               "       @OrigineCreation char(1)," & Environment.NewLine & _
                               "       @DtMiseEnFact datetime," & Environment.NewLine & _
                               "       @CdDemandeFact int," & Environment.NewLine & _
                               "       @DtLimitePaiement datetime," & Environment.NewLine & _
                               "       @DtTitre datetime," & Environment.NewLine & _
                               "       @NumTitre smallint," & Environment.NewLine & _
                               "       @AnneeTitre varchar(2)," & Environment.NewLine & _
                               "       @Annule bit," & Environment.NewLine & _
                               "       @DtAnnulation datetime," & Environment.NewLine & _
                               "       @MotifAnnulation varchar(50)," & Environment.NewLine & _
                               "       @UserAnnulation varchar(10)," & Environment.NewLine & _
                               "       @SectCL varchar(3)," & Environment.NewLine & _
                               "       @CdComplCotisation int," & Environment.NewLine & _
                               "       @TypeFacture char(1)," & Environment.NewLine & _
                               "       @CdCommande int," & Environment.NewLine & _
                               "       @CdPrestation int," & Environment.NewLine & _
                               "       @CdLotPaiements int," & Environment.NewLine & _
                               "       @OrdreLotPaiements smallint," & Environment.NewLine & _
                               "       @MoisCL varchar(6)," & Environment.NewLine & _
                               "       @Observations varchar(255)," & Environment.NewLine & _
                               "       @DtValeur datetime," & Environment.NewLine & _
                               "       @Statut varchar(2)," & Environment.NewLine & _
                               "       @BrutHT decimal(8,2)," & Environment.NewLine & _
                               "       @BrutTVA decimal(8,2)," & Environment.NewLine & _
                               "       @BrutTTC decimal(8,2)," & Environment.NewLine & _
                               "       @RemiseHT decimal(8,2)," & Environment.NewLine & _
                               "       @RemiseTVA decimal(8,2)," & Environment.NewLine & _
                               "       @RemiseTTC decimal(8,2)," & Environment.NewLine & _
                               "       @NetHT decimal(8,2)," & Environment.NewLine & _
                               "       @NetTVA decimal(8,2)," & Environment.NewLine & _
                               "       @NetTTC decimal(8,2)," & Environment.NewLine & _
                               "       @TotalPaye decimal(8,2)," & Environment.NewLine & _
                               "       @ResteAPayer decimal(8,2)," & Environment.NewLine & _
                               "       @NbArticles int," & Environment.NewLine & _
                               "       @NbPaiements int," & Environment.NewLine & _
                               "       @DerniereDatePaiement datetime," & Environment.NewLine & _
                               "       @DtRealisationPrestation datetime," & Environment.NewLine & _
                               "       @NumDetenteur varchar(12)," & Environment.NewLine & _
                               "       @DtRejetPrelevement datetime," & Environment.NewLine & _
                               "       @DtDerniereRelanceCompta datetime," & Environment.NewLine & _
                               "       @RangDerniereRelanceCompta tinyint," & Environment.NewLine & _
                               "       @CdBordereauATM int" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & _
                               "     IF (@MODE='I')" & Environment.NewLine & _
                               "            BEGIN" & Environment.NewLine & _
                               "            INSERT INTO dbo.FAC_FACTURE" & Environment.NewLine & _
                               "                   (TypeTiers," & Environment.NewLine & _
                               "                    CpTiers," & Environment.NewLine & _
                               "                    NumTiers," & Environment.NewLine & _
                               "                    Annee," & Environment.NewLine & _
                               "                    NumOrdre," & Environment.NewLine & _
                               "                    Civilite," & Environment.NewLine & _
                               "                    Nom," & Environment.NewLine & _
                               "                    Adresse," & Environment.NewLine & _
                               "                    Adresse2," & Environment.NewLine & _
                               "                    CodePostal," & Environment.NewLine & _
                               "                    Ville," & Environment.NewLine & _
                               "                    CdOrganisme," & Environment.NewLine & _
                               "                    DtCreation," & Environment.NewLine & _
                               "                    UserCreation," & Environment.NewLine & _
                               "                    OrigineCreation," & Environment.NewLine & _
                               "                    DtMiseEnFact," & Environment.NewLine & _
                               "                    CdDemandeFact," & Environment.NewLine & _
                               "                    DtLimitePaiement," & Environment.NewLine & _
                               "                    DtTitre," & Environment.NewLine & _
                               "                    NumTitre," & Environment.NewLine & _
                               "                    AnneeTitre," & Environment.NewLine & _
                               "                    Annule," & Environment.NewLine & _
                               "                    DtAnnulation," & Environment.NewLine & _
                               "                    MotifAnnulation," & Environment.NewLine & _
                               "                    UserAnnulation," & Environment.NewLine & _
                               "                    SectCL," & Environment.NewLine & _
                               "                    CdComplCotisation," & Environment.NewLine & _
                               "                    TypeFacture," & Environment.NewLine & _
                               "                    CdCommande," & Environment.NewLine & _
                               "                    CdPrestation," & Environment.NewLine & _
                               "                    CdLotPaiements," & Environment.NewLine & _
                               "                    OrdreLotPaiements," & Environment.NewLine & _
                               "                    MoisCL," & Environment.NewLine & _
                               "                    Observations," & Environment.NewLine & _
                               "                    DtValeur," & Environment.NewLine & _
                               "                    Statut," & Environment.NewLine & _
                               "                    BrutHT," & Environment.NewLine & _
                               "                    BrutTVA," & Environment.NewLine & _
                               "                    BrutTTC," & Environment.NewLine & _
                               "                    RemiseHT," & Environment.NewLine & _
                               "                    RemiseTVA," & Environment.NewLine & _
                               "                    RemiseTTC," & Environment.NewLine & _
                               "                    NetHT," & Environment.NewLine & _
                               "                    NetTVA," & Environment.NewLine & _
                               "                    NetTTC," & Environment.NewLine & _
                               "                    TotalPaye," & Environment.NewLine & _
                               "                    ResteAPayer," & Environment.NewLine & _
                               "                    NbArticles," & Environment.NewLine & _
                               "                    NbPaiements," & Environment.NewLine & _
                               "                    DerniereDatePaiement," & Environment.NewLine & _
                               "                    DtRealisationPrestation," & Environment.NewLine & _
                               "                    NumDetenteur," & Environment.NewLine & _
                               "                    DtRejetPrelevement," & Environment.NewLine & _
                               "                    DtDerniereRelanceCompta," & Environment.NewLine & _
                               "                    RangDerniereRelanceCompta," & Environment.NewLine & _
                               "                    CdBordereauATM)" & Environment.NewLine & _
                               "            VALUES" & Environment.NewLine & _
                               "                   (@TypeTiers," & Environment.NewLine & _
                               "                    @CpTiers," & Environment.NewLine & _
                               "                    @NumTiers," & Environment.NewLine & _
                               "                    @Annee," & Environment.NewLine & _
                               "                    @NumOrdre," & Environment.NewLine & _
                               "                    @Civilite," & Environment.NewLine & _
                               "                    @Nom," & Environment.NewLine & _
                               "                    @Adresse," & Environment.NewLine & _
                               "                    @Adresse2," & Environment.NewLine & _
                               "                    @CodePostal," & Environment.NewLine & _
                               "                    @Ville," & Environment.NewLine & _
                               "                    @CdOrganisme," & Environment.NewLine & _
                               "                    GETDATE()," & Environment.NewLine & _
                               "                    @UserCreation," & Environment.NewLine & _
                               "                    @OrigineCreation," & Environment.NewLine & _
                               "                    @DtMiseEnFact," & Environment.NewLine & _
                               "                    @CdDemandeFact," & Environment.NewLine & _
                               "                    @DtLimitePaiement," & Environment.NewLine & _
                               "                    @DtTitre," & Environment.NewLine & _
                               "                    @NumTitre," & Environment.NewLine & _
                               "                    @AnneeTitre," & Environment.NewLine & _
                               "                    @Annule," & Environment.NewLine & _
                               "                    @DtAnnulation," & Environment.NewLine & _
                               "                    @MotifAnnulation," & Environment.NewLine & _
                               "                    @UserAnnulation," & Environment.NewLine & _
                               "                    @SectCL," & Environment.NewLine & _
                               "                    @CdComplCotisation," & Environment.NewLine & _
                               "                    @TypeFacture," & Environment.NewLine & _
                               "                    @CdCommande," & Environment.NewLine & _
                               "                    @CdPrestation," & Environment.NewLine & _
                               "                    @CdLotPaiements," & Environment.NewLine & _
                               "                    @OrdreLotPaiements," & Environment.NewLine & _
                               "                    @MoisCL," & Environment.NewLine & _
                               "                    @Observations," & Environment.NewLine & _
                               "                    @DtValeur," & Environment.NewLine & _
                               "                    @Statut," & Environment.NewLine & _
                               "                    @BrutHT," & Environment.NewLine & _
                               "                    @BrutTVA," & Environment.NewLine & _
                               "                    @BrutTTC," & Environment.NewLine & _
                               "                    @RemiseHT," & Environment.NewLine & _
                               "                    @RemiseTVA," & Environment.NewLine & _
                               "                    @RemiseTTC," & Environment.NewLine & _
                               "                    @NetHT," & Environment.NewLine & _
                               "                    @NetTVA," & Environment.NewLine & _
                               "                    @NetTTC," & Environment.NewLine & _
                               "                    @TotalPaye," & Environment.NewLine & _
                               "                    @ResteAPayer," & Environment.NewLine & _
                               "                    @NbArticles," & Environment.NewLine & _
                               "                    @NbPaiements," & Environment.NewLine & _
                               "                    @DerniereDatePaiement," & Environment.NewLine & _
                               "                    @DtRealisationPrestation," & Environment.NewLine & _
                               "                    @NumDetenteur," & Environment.NewLine & _
                               "                    @DtRejetPrelevement," & Environment.NewLine & _
                               "                    @DtDerniereRelanceCompta," & Environment.NewLine & _
                               "                    @RangDerniereRelanceCompta," & Environment.NewLine & _
                               "                    @CdBordereauATM);" & Environment.NewLine & _
                               "            SET @IdFacture = SCOPE_IDENTITY();" & Environment.NewLine & _
                               "            END" & Environment.NewLine & Environment.NewLine & _
                               "     IF (@MODE='U')" & Environment.NewLine & _
                               "            UPDATE dbo.FAC_FACTURE" & Environment.NewLine & _
                               "            SET TypeTiers=@TypeTiers," & Environment.NewLine & _
                               "                CpTiers=@CpTiers," & Environment.NewLine & _
                               "                NumTiers=@NumTiers," & Environment.NewLine & _
                               "                Annee=@Annee," & Environment.NewLine & _
                               "                NumOrdre=@NumOrdre," & Environment.NewLine & _
                               "                Civilite=@Civilite," & Environment.NewLine & _
                               "                Nom=@Nom," & Environment.NewLine & _
                               "                Adresse=@Adresse," & Environment.NewLine & _
                               "                Adresse2=@Adresse2," & Environment.NewLine & _
                               "                CodePostal=@CodePostal," & Environment.NewLine & _
                               "                Ville=@Ville," & Environment.NewLine & _
                               "                CdOrganisme=@CdOrganisme," & Environment.NewLine & _
                               "                DtMiseEnFact=@DtMiseEnFact," & Environment.NewLine & _
                               "                CdDemandeFact=@CdDemandeFact," & Environment.NewLine & _
                               "                DtLimitePaiement=@DtLimitePaiement," & Environment.NewLine & _
                               "                DtTitre=@DtTitre," & Environment.NewLine & _
                               "                NumTitre=@NumTitre," & Environment.NewLine & _
                               "                AnneeTitre=@AnneeTitre," & Environment.NewLine & _
                               "                Annule=@Annule," & Environment.NewLine & _
                               "                DtAnnulation=@DtAnnulation," & Environment.NewLine & _
                               "                MotifAnnulation=@MotifAnnulation," & Environment.NewLine & _
                               "                UserAnnulation=@UserAnnulation," & Environment.NewLine & _
                               "                SectCL=@SectCL," & Environment.NewLine & _
                               "                CdComplCotisation=@CdComplCotisation," & Environment.NewLine & _
                               "                TypeFacture=@TypeFacture," & Environment.NewLine & _
                               "                CdCommande=@CdCommande," & Environment.NewLine & _
                               "                CdPrestation=@CdPrestation," & Environment.NewLine & _
                               "                CdLotPaiements=@CdLotPaiements," & Environment.NewLine & _
                               "                OrdreLotPaiements=@OrdreLotPaiements," & Environment.NewLine & _
                               "                MoisCL=@MoisCL," & Environment.NewLine & _
                               "                Observations=@Observations," & Environment.NewLine & _
                               "                DtValeur=@DtValeur," & Environment.NewLine & _
                               "                Statut=@Statut," & Environment.NewLine & _
                               "                BrutHT=@BrutHT," & Environment.NewLine & _
                               "                BrutTVA=@BrutTVA," & Environment.NewLine & _
                               "                BrutTTC=@BrutTTC," & Environment.NewLine & _
                               "                RemiseHT=@RemiseHT," & Environment.NewLine & _
                               "                RemiseTVA=@RemiseTVA," & Environment.NewLine & _
                               "                RemiseTTC=@RemiseTTC," & Environment.NewLine & _
                               "                NetHT=@NetHT," & Environment.NewLine & _
                               "                NetTVA=@NetTVA," & Environment.NewLine & _
                               "                NetTTC=@NetTTC," & Environment.NewLine & _
                               "                TotalPaye=@TotalPaye," & Environment.NewLine & _
                               "                ResteAPayer=@ResteAPayer," & Environment.NewLine & _
                               "                NbArticles=@NbArticles," & Environment.NewLine & _
                               "                NbPaiements=@NbPaiements," & Environment.NewLine & _
                               "                DerniereDatePaiement=@DerniereDatePaiement," & Environment.NewLine & _
                               "                DtRealisationPrestation=@DtRealisationPrestation," & Environment.NewLine & _
                               "                NumDetenteur=@NumDetenteur," & Environment.NewLine & _
                               "                DtRejetPrelevement=@DtRejetPrelevement," & Environment.NewLine & _
                               "                DtDerniereRelanceCompta=@DtDerniereRelanceCompta," & Environment.NewLine & _
                               "                RangDerniereRelanceCompta=@RangDerniereRelanceCompta," & Environment.NewLine & _
                               "                CdBordereauATM=@CdBordereauATM" & Environment.NewLine & _
                               "            WHERE IdFacture=@IdFacture;" & Environment.NewLine & Environment.NewLine & _
                               "     IF (@MODE='D')" & Environment.NewLine & _
                               "            DELETE FROM dbo.FAC_FACTURE" & Environment.NewLine & _
                               "            WHERE IdFacture = @IdFacture;" & Environment.NewLine & Environment.NewLine & _
                               "END")

               ' This key is created after both FAC_FACTURE.CdBordereauATM and FAC_BORDEREAU_ATM
               ' exist. With NO ACTION, a slip linked to any invoice cannot be deleted until the
               ' invoices are unlinked.
               EnqueueCreateForeignKey("dbo.FAC_FACTURE", _
                                       "FAC_FACTURE_fk7", _
                                       "CdBordereauATM", _
                                       "dbo.FAC_BORDEREAU_ATM", _
                                       "IDBordereauATM", _
                                       "NO ACTION", "NO ACTION")

               ' This returns how many rows still point at the slip: invoices plus FAC_BORDEREAU
               ' rows. Both foreign keys use NO ACTION, so a delete through
               ' Action_FAC_BORDEREAU_ATM fails while NbUsed is above 0. COUNT(*) never returns
               ' NULL, so the sum is always a number, and it is 0 for an unknown ID.
               EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getUsed_FAC_BORDERAU_ATM" & Environment.NewLine & _
                               "       @CdBordereauATM int" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & _
                               Environment.NewLine & _
                               "  DECLARE @Nb AS int;" & Environment.NewLine & _
                               Environment.NewLine & _
                               "  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine & _
                               "           FROM dbo.FAC_FACTURE" & Environment.NewLine & _
                               "           WHERE CdBordereauATM=@CdBordereauATM);" & Environment.NewLine & _
                               Environment.NewLine & _
                               "  SET @Nb= @Nb + (SELECT COUNT(*)" & Environment.NewLine & _
                               "           FROM dbo.FAC_BORDEREAU" & Environment.NewLine & _
                               "           WHERE CdBordereauATM=@CdBordereauATM);" & Environment.NewLine & _
                               Environment.NewLine & _
                               "  SELECT @Nb AS NbUsed;" & Environment.NewLine & _
                               Environment.NewLine & _
                               "END")

               ' Both V_FAC_A_FACTURER and V_FAC_FACTURE_COTISATION select from V_FAC_FACTURE WITH
               ' SCHEMABINDING. SQL Server refuses to drop a view that another schema-bound view
               ' references, so the dependents are dropped first and V_FAC_FACTURE last.
               EnqueueDropView("dbo.V_FAC_A_FACTURER", False)
               ' V_FAC_A_FACTURER and V_FAC_FACTURE_COTISATION read V_FAC_FACTURE but not each
               ' other. Swapping their two drops would therefore still succeed, as long as both
               ' come before the drop of V_FAC_FACTURE. The False argument is passed the same way
               ' for all three views. Dropping a view also discards any permissions or indexes
               ' defined on it. Nothing queued in this method grants or creates those again after
               ' the views are rebuilt. If anything depends on them, it would have to be queued
               ' after the matching CREATE VIEW below.
               EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", False)
               ' After this drop and before the CREATE VIEW that follows, none of the three
               ' invoice views exists. Any statement inserted into that gap that selects from them
               ' would fail. FAC_FACTURE.CdBordereauATM has already been added above, so the
               ' rebuilt V_FAC_FACTURE can list f.CdBordereauATM. The rebuilt
               ' V_FAC_FACTURE_COTISATION in turn selects f.CdBordereauATM from V_FAC_FACTURE. For
               ' that reason it can only be created after the new V_FAC_FACTURE exists, and this
               ' fixes the creation order below.
               EnqueueDropView("dbo.V_FAC_FACTURE", False)

               ' The views are recreated in the reverse of the drop order. The two dependents bind
               ' to V_FAC_FACTURE, so it has to exist before them. It is rebuilt here so that it
               ' also exposes f.CdBordereauATM.
               EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE" & Environment.NewLine & _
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
                               "         p.CodePrestation," & Environment.NewLine & _
                               "         p.CdCategorie AS CategoriePrestation," & Environment.NewLine & _
                               "         p.LibPrestation," & Environment.NewLine & _
                               "         RF_FATYFA.LibRef AS LibTypeFacture," & Environment.NewLine & _
                               "         RF_FAORIG.LibRef AS LibOrigineCreation," & Environment.NewLine & _
                               "         RF_FASTAL.LibRef AS LibStatutLong," & Environment.NewLine & _
                               "         RF_FASTAC.LibRef AS LibStatutCourt," & Environment.NewLine & _
                               "         o.CodeComptabilite," & Environment.NewLine & _
                               "         o.LibelleCourt AS LibOrganismeNomCourt," & Environment.NewLine & _
                               "         o.LibelleLong AS LibOrganismeNomLong," & Environment.NewLine & _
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
                               "         f.DtRejetPrelevement," & Environment.NewLine & _
                               "         f.DtDerniereRelanceCompta," & Environment.NewLine & _
                               "         f.RangDerniereRelanceCompta," & Environment.NewLine & _
                               "         f.CdBordereauATM" & Environment.NewLine & _
                               "  FROM (((((dbo.FAC_FACTURE f" & Environment.NewLine & _
                               "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FATYFA') AS RF_FATYFA ON f.TypeFacture = RF_FATYFA.ValRef)" & Environment.NewLine & _
                               "  INNER JOIN dbo.FAC_PRESTATIONS p ON f.CdPrestation = p.IdPrestation)" & Environment.NewLine & _
                               "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FAORIG') AS RF_FAORIG ON f.OrigineCreation = RF_FAORIG.ValRef)" & Environment.NewLine & _
                               "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAC') AS RF_FASTAC ON f.Statut = RF_FASTAC.ValRef)" & Environment.NewLine & _
                               "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAL') AS RF_FASTAL ON f.Statut = RF_FASTAL.ValRef)" & Environment.NewLine & _
                               "  INNER JOIN dbo.REF_ORGANISME o ON f.CdOrganisme = o.IdOrganisme;")

               ' TauxNotifElectronique is the electronic share of all movements, with NULL counts
               ' treated as 0. For example, NbMvtPapier = 3 and NbMvtElectronique = 1 give 1 / 4 =
               ' 0.25. A total of 0 yields 0 instead of a division by zero. Both operands are
               ' converted to decimal(5,0), so a count above 99999 raises an overflow error. The
               ' inner join keeps only invoices that have a FAC_COMPL_COTISATION row.
               EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine & _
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
                                "         f.CodeComptabilite," & Environment.NewLine & _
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
                                "         f.DtRejetPrelevement," & Environment.NewLine & _
                                "         f.DtDerniereRelanceCompta," & Environment.NewLine & _
                                "         f.RangDerniereRelanceCompta," & Environment.NewLine & _
                                "         f.CdBordereauATM," & Environment.NewLine & _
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

               ' An invoice qualifies through one of two branches. Without a cotisation it needs
               ' DtMiseEnFact to be NULL. With a cotisation it needs DtTitre to be NULL instead.
               ' Both branches also require type 'F' or 'P', no CdDemandeFact, not cancelled, and
               ' TotalPaye = 0. Because the view reads V_FAC_FACTURE, an invoice dropped by that
               ' view's inner joins never appears here.
               EnqueueWithInfo("CREATE VIEW dbo.V_FAC_A_FACTURER" & Environment.NewLine & _
                     "WITH SCHEMABINDING" & Environment.NewLine & _
                     "AS" & Environment.NewLine & _
                     "  SELECT p.IdPrestation," & Environment.NewLine & _
                     "         p.CodePrestation," & Environment.NewLine & _
                     "         p.CdOrganisme," & Environment.NewLine & _
                     "         p.CdCategorie," & Environment.NewLine & _
                     "         p.LibPrestation," & Environment.NewLine & _
                     "         f.Annee," & Environment.NewLine & _
                     "         f.TypeFacture," & Environment.NewLine & _
                     "         f.IDFacture" & Environment.NewLine & _
                     "  FROM dbo.FAC_PRESTATIONS p" & Environment.NewLine & _
                     "  INNER JOIN dbo.V_FAC_FACTURE f ON p.IdPrestation = f.CdPrestation" & Environment.NewLine & _
                     "  WHERE ((f.CdComplCotisation Is Null)" & Environment.NewLine & _
                     "     AND (f.TypeFacture IN ('F','P'))" & Environment.NewLine & _
                     "     AND (f.DtMiseEnFact Is Null)" & Environment.NewLine & _
                     "     AND (f.CdDemandeFact Is Null)" & Environment.NewLine & _
                     "     AND (f.Annule=0)" & Environment.NewLine & _
                     "     AND (f.TotalPaye=0))" & Environment.NewLine & _
                     "  OR ((f.CdComplCotisation Is Not Null)" & Environment.NewLine & _
                     "     AND (f.TypeFacture IN ('F','P'))" & Environment.NewLine & _
                     "     AND (f.CdDemandeFact Is Null)" & Environment.NewLine & _
                     "     AND (f.DtTitre Is Null)" & Environment.NewLine & _
                     "     AND (f.Annule=0)" & Environment.NewLine & _
                     "     AND (f.TotalPaye=0))")

          End Sub


     End Class


End Namespace
