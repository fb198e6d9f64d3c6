' Moves the InterServices SQL Server schema from step 37 to step 38 by queuing a fixed sequence of
' commands. The sequence adds three nullable columns to FAC_FACTURE, registers four status codes
' under both the FASTAC and FASTAL groups of REF_DIVERS, and drops then rebuilds three
' schema-bound views and one stored procedure. It also redefines the save procedure so it carries
' the new columns. The constructor hands a worker, a checker and the pair 37, 38 to
' BaseSqlServerUpdater, and FillSqlCommands only calls the base's enqueue helpers. Queue order is
' load-bearing: the columns exist before anything names them, dependent views go before the view
' they bind to, and V_FAC_FACTURE returns before the views that select from it.
Imports Microsoft.Data.SqlClient
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Holds no state of its own: everything it contributes is the constructor arguments and the
    ''' ordered command list built in FillSqlCommands. Friend and NotInheritable keep it inside this
    ''' assembly with no subclasses, so editing the command list here cannot be overridden
    ''' elsewhere.
    ''' </summary>
    Friend NotInheritable Class Version0037To0038Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so every instance is built identically and no per-call configuration
        ''' can change which commands are queued.
        ''' </summary>
        Public Sub New()
            ' A fresh worker from the NewInstance factory and a newly constructed
            ' InterServicesDataChecker go straight to the base together with 37 and 38. None of
            ' the four values is kept in this class, so anything that reads them does so through
            ' BaseSqlServerUpdater.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 37, 38)
        End Sub

        '        ajout dans table FAC_FACTURE de 3 nouvelles colonnes : DtRejetPrelevement, DtDerniereRelanceCompta et RangDerniereRelanceCompta
        '        ajout de 4 nouveaux codes et libellés dans REF_DIVERS (FASTAC et FASTAL) :
        'FASTAC - PT - Attente prél.
        'FASTAC - PJ - Rejet prél.
        'FASTAC - TR - Titre relancé
        'FASTAC - PR - Rej. prél. relancé
        'FASTAL - PT - Attente de prélèvement
        'FASTAL - PJ - Prélèvement rejeté
        'FASTAL - TR - Titre relancé par la comptabilité
        'FASTAL - PR - Prélèvement rejeté relancé par la comptabilité
        'ajout d'une nouvelle factory sp_getcol_FAC_FACTURE_TitreEmis_All
        'recréation des vues V_FAC_FACTURE_COTISATION, V_FAC_A_FACTURER et V_FAC_FACTURE

        Protected Overrides Sub FillSqlCommands()
            ' Each column is added in its own statement and declared NULL, so rows already in
            ' FAC_FACTURE take NULL and no default constraint is needed. These three statements
            ' sit at the head of the queue because everything queued later names the new columns:
            ' the redefined Action_FAC_FACTURE, V_FAC_FACTURE and
            ' sp_getcol_FAC_FACTURE_TitreEmis_All through f.*. If they ran later, those
            ' definitions would fail on unknown column names.
            Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD DtRejetPrelevement datetime NULL;")
            ' Same datetime type as DtRejetPrelevement, and carried in the same order through the
            ' save procedure's parameter list, insert columns and update assignments.
            Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD DtDerniereRelanceCompta datetime NULL;")
            ' tinyint holds 0 to 255, so the matching procedure parameter rejects a rank of 256
            ' with an overflow error when the value is converted, before any row is written.
            Enqueue("ALTER TABLE dbo.FAC_FACTURE ADD RangDerniereRelanceCompta tinyint NULL;")

            ' The four FASTAC codes hold short labels. V_FAC_FACTURE surfaces them as
            ' LibStatutCourt by inner-joining REF_DIVERS rows filtered to CodeRef 'FASTAC' on
            ' f.Statut = ValRef. Worked case: an invoice whose Statut is 'PJ' only stays visible
            ' in the views if a row ('FASTAC','PJ') exists. Without this insert that invoice
            ' silently disappears from V_FAC_FACTURE and from both views built on it.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','PT','Attente prél.');")
            ' 'PJ' is the value matched against f.Statut. Statut is varchar(2) in the save
            ' procedure, so each ValRef here is at most two characters long.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','PJ','Rejet prél.');")
            ' The 'TR' code follows the same join rule as its neighbours: it is needed in both
            ' FASTAC and FASTAL for a TR invoice to appear.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','TR','Titre relancé');")
            ' 'PR' completes the FASTAC set. Each of the four codes inserted here has a FASTAL
            ' twin below with the identical ValRef.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','PR','Rej. prél. relancé');")

            ' The FASTAL group repeats the same four ValRef values with longer labels, which
            ' V_FAC_FACTURE exposes as LibStatutLong. The view joins FASTAL on Statut as an inner
            ' join, separately from FASTAC. An invoice is therefore kept only when its status
            ' exists in both groups: a 'PT' invoice with a FASTAC row but no FASTAL row still
            ' drops out.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','PT','Attente de prélèvement');")
            ' Here the label is the long form of the FASTAC label 'Rejet prél.' for the same 'PJ'
            ' status.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','PJ','Prélèvement rejeté');")
            ' The label text may be longer than the FASTAC one. Only the ValRef has to match the
            ' short group exactly.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','TR','Titre relancé par la comptabilité');")
            ' Every insert runs unconditionally, with no existence test. If a ('FASTAL','PR') row
            ' were already present, the second copy would make V_FAC_FACTURE return each PR
            ' invoice twice, because the join multiplies matching rows.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','PR','Prélèvement rejeté relancé par la comptabilité');")

            ' Both V_FAC_FACTURE_COTISATION and V_FAC_A_FACTURER select from V_FAC_FACTURE, and
            ' all three are created WITH SCHEMABINDING. SQL Server refuses to drop a view while a
            ' schema-bound view still references it. The two dependent views must therefore be
            ' dropped first, as done here, before V_FAC_FACTURE itself is dropped.
            EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", False)
            ' The second dependent view also has to be gone before V_FAC_FACTURE can be dropped,
            ' for the same binding reason.
            EnqueueDropView("dbo.V_FAC_A_FACTURER", False)
            ' Dropped last of the three because nothing else here binds to it once the two
            ' dependents are gone. It is recreated first further down for the mirror-image reason.
            EnqueueDropView("dbo.V_FAC_FACTURE", False)
            ' Dropped ahead of the CREATE PROCEDURE at the end of the queue, since CREATE fails
            ' when a procedure with that name already exists. The last argument differs from the
            ' view drops, and its meaning lives in the base class.
            EnqueueDropProcedure("dbo.sp_getcol_FAC_FACTURE_TitreEmis_All", True)

            ' ALTER rather than CREATE, so Action_FAC_FACTURE must already exist. The mode switch
            ' works like this: 'I' inserts with DtCreation taken from GETDATE() and returns the
            ' new identity through @IdFacture, 'U' overwrites one row by IdFacture, and 'D'
            ' deletes it. Any other letter does nothing. 'U' never touches DtCreation,
            ' UserCreation or OrigineCreation, so those keep their insert-time values. No
            ' parameter has a default, so every call must now supply the three new trailing ones.
            ' Each fragment ends with Environment.NewLine so tokens such as AS and BEGIN are not
            ' glued together.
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
                    "       @DtRealisationPrestation datetime," & Environment.NewLine &
                    "       @NumDetenteur varchar(12)," & Environment.NewLine &
                    "       @DtRejetPrelevement datetime," & Environment.NewLine &
                    "       @DtDerniereRelanceCompta datetime," & Environment.NewLine &
                    "       @RangDerniereRelanceCompta tinyint" & Environment.NewLine &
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
                    "                    DtRealisationPrestation," & Environment.NewLine &
                    "                    NumDetenteur," & Environment.NewLine &
                    "                    DtRejetPrelevement," & Environment.NewLine &
                    "                    DtDerniereRelanceCompta," & Environment.NewLine &
                    "                    RangDerniereRelanceCompta)" & Environment.NewLine &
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
                    "                    @DtRealisationPrestation," & Environment.NewLine &
                    "                    @NumDetenteur," & Environment.NewLine &
                    "                    @DtRejetPrelevement," & Environment.NewLine &
                    "                    @DtDerniereRelanceCompta," & Environment.NewLine &
                    "                    @RangDerniereRelanceCompta);" & Environment.NewLine &
                    "            SET @IdFacture = SCOPE_IDENTITY();" & Environment.NewLine &
                    "            END" & Environment.NewLine & Environment.NewLine &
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
                    "                DtRealisationPrestation=@DtRealisationPrestation," & Environment.NewLine &
                    "                NumDetenteur=@NumDetenteur," & Environment.NewLine &
                    "                DtRejetPrelevement=@DtRejetPrelevement," & Environment.NewLine &
                    "                DtDerniereRelanceCompta=@DtDerniereRelanceCompta," & Environment.NewLine &
                    "                RangDerniereRelanceCompta=@RangDerniereRelanceCompta" & Environment.NewLine &
                    "            WHERE IdFacture=@IdFacture;" & Environment.NewLine & Environment.NewLine &
                    "     IF (@MODE='D')" & Environment.NewLine &
                    "            DELETE FROM dbo.FAC_FACTURE" & Environment.NewLine &
                    "            WHERE IdFacture = @IdFacture;" & Environment.NewLine & Environment.NewLine &
                    "END")

            ' This view is recreated before the other two because they select from it, and a
            ' schema-bound view may only reference schema-bound views. SCHEMABINDING also requires
            ' the two-part dbo. names used throughout. All six joins are inner joins. A row
            ' survives only if TypeFacture matches FATYFA, CdPrestation matches a prestation,
            ' OrigineCreation matches FAORIG, Statut matches both FASTAC and FASTAL, and
            ' CdOrganisme matches an organism. A NULL in any of those columns removes the invoice.
            ' The three new columns are appended at the end of the select list.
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
                    "         f.RangDerniereRelanceCompta" & Environment.NewLine &
                    "  FROM (((((dbo.FAC_FACTURE f" & Environment.NewLine &
                    "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FATYFA') AS RF_FATYFA ON f.TypeFacture = RF_FATYFA.ValRef)" & Environment.NewLine &
                    "  INNER JOIN dbo.FAC_PRESTATIONS p ON f.CdPrestation = p.IdPrestation)" & Environment.NewLine &
                    "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FAORIG') AS RF_FAORIG ON f.OrigineCreation = RF_FAORIG.ValRef)" & Environment.NewLine &
                    "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAC') AS RF_FASTAC ON f.Statut = RF_FASTAC.ValRef)" & Environment.NewLine &
                    "  INNER JOIN (SELECT CodeRef, ValRef, LibRef, Ordre FROM dbo.REF_DIVERS WHERE CodeRef='FASTAL') AS RF_FASTAL ON f.Statut = RF_FASTAL.ValRef)" & Environment.NewLine &
                    "  INNER JOIN dbo.REF_ORGANISME o ON f.CdOrganisme = o.IdOrganisme;")

            ' The view lists invoices still awaiting billing, and two OR branches choose them.
            ' Without a contribution link (CdComplCotisation NULL), a type 'F' or 'P' invoice
            ' qualifies when DtMiseEnFact and CdDemandeFact are both NULL, Annule is 0 and
            ' TotalPaye is 0. With a link, DtTitre must be NULL instead of DtMiseEnFact. Example:
            ' a linked 'P' invoice with DtMiseEnFact already set but DtTitre NULL still qualifies.
            ' Annule or TotalPaye being NULL fails the equality test and excludes the row, as does
            ' anything V_FAC_FACTURE itself filters out.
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

            ' The view extends every V_FAC_FACTURE column with the contribution details joined on
            ' CdComplCotisation, so invoices without a contribution link never appear. NbMvtTotal
            ' treats a NULL count as 0. TauxNotifElectronique divides electronic by total
            ' movements after converting both to decimal(5,0), giving a decimal(11,6) result.
            ' Worked case: 30 paper and 10 electronic give 10 / 40 = 0.250000. When both counts
            ' are NULL or 0, the CASE returns 0 instead of dividing by zero. A count above 99999
            ' fails the decimal(5,0) conversion with an overflow error.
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
                    "         c.NbDocCircOC" & Environment.NewLine &
                    "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
                    "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation;")

            ' The procedure returns every FAC_FACTURE column, including the three new ones through
            ' f.*, for invoices whose title number, title year and title date are all set. It
            ' keeps only invoices whose organism carries the given three-character accounting
            ' code. The Annule IS NOT NULL test keeps cancelled and uncancelled invoices alike and
            ' drops only rows where the flag is NULL. Rows sort by AnneeTitre then NumTitre.
            ' AnneeTitre is a two-character string, so years compare as text, for example '09'
            ' before '10'. This command is last in the queue, after its old definition was
            ' dropped.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_TitreEmis_All" & Environment.NewLine &
                    "       @CdComptabilite varchar(3)" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine & Environment.NewLine &
                    "   SELECT f.*" & Environment.NewLine &
                    "   FROM dbo.FAC_FACTURE f" & Environment.NewLine &
                    "   INNER JOIN dbo.REF_ORGANISME o" & Environment.NewLine &
                    "   ON f.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                    "   WHERE f.NumTitre IS NOT NULL" & Environment.NewLine &
                    "     AND f.AnneeTitre IS NOT NULL" & Environment.NewLine &
                    "     AND f.DtTitre IS NOT NULL" & Environment.NewLine &
                    "     AND f.Annule IS NOT NULL" & Environment.NewLine &
                    "     AND o.CodeComptabilite=@CdComptabilite" & Environment.NewLine &
                    "   ORDER BY f.AnneeTitre, f.NumTitre;" & Environment.NewLine & Environment.NewLine &
                    "END")

        End Sub

    End Class

End Namespace
