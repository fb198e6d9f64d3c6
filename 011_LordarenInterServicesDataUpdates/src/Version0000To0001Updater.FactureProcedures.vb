' Defines the stored procedures that insert, update, delete and query rows of dbo.FAC_FACTURE, as
' one part of the Version0000To0001Updater class built on BaseSqlServerUpdater. The single method
' sp_FAC_FACTURE builds each CREATE PROCEDURE script as one string, with lines joined by
' Environment.NewLine, and passes it to the inherited EnqueueWithInfo, one call per procedure, in
' a fixed order. SQL Server requires CREATE PROCEDURE to be the first statement of its batch, so
' the scripts cannot be merged into one call. The queries also read dbo.V_FAC_FACTURE,
' dbo.V_FAC_A_FACTURER and dbo.FAC_PAIEMENT, which must exist by the time the procedures run.
Imports GallaTor.Data.SqlServer
Imports Lordaren.InterServices.Data

Namespace Lordaren.InterServices.Data.Updates
Partial Friend NotInheritable Class Version0000To0001Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Hands over one script per procedure: Action_FAC_FACTURE first, then the lookups, list
    ''' queries, existence counts and the maximum query. No script depends on another procedure, so
    ''' changing the order of these calls does not change what gets created. Each script is plain
    ''' CREATE, not CREATE OR ALTER, so running the method against a database that already holds a
    ''' procedure with the same name makes SQL Server reject that statement. Keep the SQL text, the
    ''' parameter lists and the column lists in step with the FAC_FACTURE table definition.
    ''' </summary>
    Private Sub sp_FAC_FACTURE()
        ' Action_FAC_FACTURE picks its operation from the one-character @MODE: 'I' inserts, 'U'
        ' updates the row whose key is @IdFacture, and 'D' deletes it. Any other value matches
        ' none of the three IF tests, so the procedure ends without touching the table or raising
        ' an error. Every column parameter must be supplied even for 'D', because none has a
        ' default value. In 'I' mode the incoming @IdFacture is ignored, and SCOPE_IDENTITY() puts
        ' the identity value made by this insert back into the OUTPUT parameter. For 'U' or 'D'
        ' with, say, @IdFacture=42 and no such row, zero rows are affected and no error is raised.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_FACTURE" & System.Environment.NewLine &
                               "       @MODE char(1)," & System.Environment.NewLine &
                               "       @IdFacture int OUTPUT," & System.Environment.NewLine &
                               "       @TypeTiers int," & System.Environment.NewLine &
                               "       @CpTiers char(2)," & System.Environment.NewLine &
                               "       @NumTiers char(8)," & System.Environment.NewLine &
                               "       @Annee char(2)," & System.Environment.NewLine &
                               "       @NumOrdre smallint," & System.Environment.NewLine &
                               "       @Civilite varchar(4)," & System.Environment.NewLine &
                               "       @Nom varchar(30)," & System.Environment.NewLine &
                               "       @Adresse varchar(30)," & System.Environment.NewLine &
                               "       @Adresse2 varchar(30)," & System.Environment.NewLine &
                               "       @CodePostal char(5)," & System.Environment.NewLine &
                               "       @Ville varchar(30)," & System.Environment.NewLine &
                               "       @CdOrganisme char(5)," & System.Environment.NewLine &
                               "       @DtCreation datetime," & System.Environment.NewLine &
                               "       @UserCreation varchar(10)," & System.Environment.NewLine &
                               "       @OrigineCreation char(1)," & System.Environment.NewLine &
                               "       @DtMiseEnFact datetime," & System.Environment.NewLine &
                               "       @CdDemandeFact int," & System.Environment.NewLine &
                               "       @DtLimitePaiement datetime," & System.Environment.NewLine &
                               "       @DtTitre datetime," & System.Environment.NewLine &
                               "       @NumTitre smallint," & System.Environment.NewLine &
                               "       @AnneeTitre varchar(2)," & System.Environment.NewLine &
                               "       @Annule bit," & System.Environment.NewLine &
                               "       @Statut char(2)," & System.Environment.NewLine &
                               "       @DtAnnulation datetime," & System.Environment.NewLine &
                               "       @MotifAnnulation varchar(50)," & System.Environment.NewLine &
                               "       @UserAnnulation varchar(10)," & System.Environment.NewLine &
                               "       @DtEditLivreBovin datetime," & System.Environment.NewLine &
                               "       @Categorie varchar(4)," & System.Environment.NewLine &
                               "       @NbPages tinyint," & System.Environment.NewLine &
                               "       @NbBovins smallint," & System.Environment.NewLine &
                               "       @AdhEstElevage bit," & System.Environment.NewLine &
                               "       @SectCL varchar(3)," & System.Environment.NewLine &
                               "       @NbMvtPapier int," & System.Environment.NewLine &
                               "       @NbMvtElectronique int," & System.Environment.NewLine &
                               "       @NbMvtIgnore int," & System.Environment.NewLine &
                               "       @TypeFacture char(1)," & System.Environment.NewLine &
                               "       @CdCommande int," & System.Environment.NewLine &
                               "       @CdPrestation int," & System.Environment.NewLine &
                               "       @CdLotPaiements int," & System.Environment.NewLine &
                               "       @OrdreLotPaiements smallint," & System.Environment.NewLine &
                               "       @MoisCL varchar(6)," & System.Environment.NewLine &
                               "       @Observations varchar(255)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "     IF (@MODE='I')" & System.Environment.NewLine &
                               "            BEGIN" & System.Environment.NewLine &
                               "            INSERT INTO dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "                   (TypeTiers," & System.Environment.NewLine &
                               "                    CpTiers," & System.Environment.NewLine &
                               "                    NumTiers," & System.Environment.NewLine &
                               "                    Annee," & System.Environment.NewLine &
                               "                    NumOrdre," & System.Environment.NewLine &
                               "                    Civilite," & System.Environment.NewLine &
                               "                    Nom," & System.Environment.NewLine &
                               "                    Adresse," & System.Environment.NewLine &
                               "                    Adresse2," & System.Environment.NewLine &
                               "                    CodePostal," & System.Environment.NewLine &
                               "                    Ville," & System.Environment.NewLine &
                               "                    CdOrganisme," & System.Environment.NewLine &
                               "                    DtCreation," & System.Environment.NewLine &
                               "                    UserCreation," & System.Environment.NewLine &
                               "                    OrigineCreation," & System.Environment.NewLine &
                               "                    DtMiseEnFact," & System.Environment.NewLine &
                               "                    CdDemandeFact," & System.Environment.NewLine &
                               "                    DtLimitePaiement," & System.Environment.NewLine &
                               "                    DtTitre," & System.Environment.NewLine &
                               "                    NumTitre," & System.Environment.NewLine &
                               "                    AnneeTitre," & System.Environment.NewLine &
                               "                    Annule," & System.Environment.NewLine &
                               "                    Statut," & System.Environment.NewLine &
                               "                    DtAnnulation," & System.Environment.NewLine &
                               "                    MotifAnnulation," & System.Environment.NewLine &
                               "                    UserAnnulation," & System.Environment.NewLine &
                               "                    DtEditLivreBovin," & System.Environment.NewLine &
                               "                    Categorie," & System.Environment.NewLine &
                               "                    NbPages," & System.Environment.NewLine &
                               "                    NbBovins," & System.Environment.NewLine &
                               "                    AdhEstElevage," & System.Environment.NewLine &
                               "                    SectCL," & System.Environment.NewLine &
                               "                    NbMvtPapier," & System.Environment.NewLine &
                               "                    NbMvtElectronique," & System.Environment.NewLine &
                               "                    NbMvtIgnore," & System.Environment.NewLine &
                               "                    TypeFacture," & System.Environment.NewLine &
                               "                    CdCommande," & System.Environment.NewLine &
                               "                    CdPrestation," & System.Environment.NewLine &
                               "                    CdLotPaiements," & System.Environment.NewLine &
                               "                    OrdreLotPaiements," & System.Environment.NewLine &
                               "                    MoisCL," & System.Environment.NewLine &
                               "                    Observations)" & System.Environment.NewLine &
                               "            VALUES" & System.Environment.NewLine &
                               "                   (@TypeTiers," & System.Environment.NewLine &
                               "                    @CpTiers," & System.Environment.NewLine &
                               "                    @NumTiers," & System.Environment.NewLine &
                               "                    @Annee," & System.Environment.NewLine &
                               "                    @NumOrdre," & System.Environment.NewLine &
                               "                    @Civilite," & System.Environment.NewLine &
                               "                    @Nom," & System.Environment.NewLine &
                               "                    @Adresse," & System.Environment.NewLine &
                               "                    @Adresse2," & System.Environment.NewLine &
                               "                    @CodePostal," & System.Environment.NewLine &
                               "                    @Ville," & System.Environment.NewLine &
                               "                    @CdOrganisme," & System.Environment.NewLine &
                               "                    @DtCreation," & System.Environment.NewLine &
                               "                    @UserCreation," & System.Environment.NewLine &
                               "                    @OrigineCreation," & System.Environment.NewLine &
                               "                    @DtMiseEnFact," & System.Environment.NewLine &
                               "                    @CdDemandeFact," & System.Environment.NewLine &
                               "                    @DtLimitePaiement," & System.Environment.NewLine &
                               "                    @DtTitre," & System.Environment.NewLine &
                               "                    @NumTitre," & System.Environment.NewLine &
                               "                    @AnneeTitre," & System.Environment.NewLine &
                               "                    @Annule," & System.Environment.NewLine &
                               "                    @Statut," & System.Environment.NewLine &
                               "                    @DtAnnulation," & System.Environment.NewLine &
                               "                    @MotifAnnulation," & System.Environment.NewLine &
                               "                    @UserAnnulation," & System.Environment.NewLine &
                               "                    @DtEditLivreBovin," & System.Environment.NewLine &
                               "                    @Categorie," & System.Environment.NewLine &
                               "                    @NbPages," & System.Environment.NewLine &
                               "                    @NbBovins," & System.Environment.NewLine &
                               "                    @AdhEstElevage," & System.Environment.NewLine &
                               "                    @SectCL," & System.Environment.NewLine &
                               "                    @NbMvtPapier," & System.Environment.NewLine &
                               "                    @NbMvtElectronique," & System.Environment.NewLine &
                               "                    @NbMvtIgnore," & System.Environment.NewLine &
                               "                    @TypeFacture," & System.Environment.NewLine &
                               "                    @CdCommande," & System.Environment.NewLine &
                               "                    @CdPrestation," & System.Environment.NewLine &
                               "                    @CdLotPaiements," & System.Environment.NewLine &
                               "                    @OrdreLotPaiements," & System.Environment.NewLine &
                               "                    @MoisCL," & System.Environment.NewLine &
                               "                    @Observations);" & System.Environment.NewLine &
                               "            SET @IdFacture = SCOPE_IDENTITY();" & System.Environment.NewLine &
                               "            END" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     IF (@MODE='U')" & System.Environment.NewLine &
                               "            UPDATE dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "            SET TypeTiers=@TypeTiers," & System.Environment.NewLine &
                               "                CpTiers=@CpTiers," & System.Environment.NewLine &
                               "                NumTiers=@NumTiers," & System.Environment.NewLine &
                               "                Annee=@Annee," & System.Environment.NewLine &
                               "                NumOrdre=@NumOrdre," & System.Environment.NewLine &
                               "                Civilite=@Civilite," & System.Environment.NewLine &
                               "                Nom=@Nom," & System.Environment.NewLine &
                               "                Adresse=@Adresse," & System.Environment.NewLine &
                               "                Adresse2=@Adresse2," & System.Environment.NewLine &
                               "                CodePostal=@CodePostal," & System.Environment.NewLine &
                               "                Ville=@Ville," & System.Environment.NewLine &
                               "                CdOrganisme=@CdOrganisme," & System.Environment.NewLine &
                               "                DtCreation=@DtCreation," & System.Environment.NewLine &
                               "                UserCreation=@UserCreation," & System.Environment.NewLine &
                               "                OrigineCreation=@OrigineCreation," & System.Environment.NewLine &
                               "                DtMiseEnFact=@DtMiseEnFact," & System.Environment.NewLine &
                               "                CdDemandeFact=@CdDemandeFact," & System.Environment.NewLine &
                               "                DtLimitePaiement=@DtLimitePaiement," & System.Environment.NewLine &
                               "                DtTitre=@DtTitre," & System.Environment.NewLine &
                               "                NumTitre=@NumTitre," & System.Environment.NewLine &
                               "                AnneeTitre=@AnneeTitre," & System.Environment.NewLine &
                               "                Annule=@Annule," & System.Environment.NewLine &
                               "                Statut=@Statut," & System.Environment.NewLine &
                               "                DtAnnulation=@DtAnnulation," & System.Environment.NewLine &
                               "                MotifAnnulation=@MotifAnnulation," & System.Environment.NewLine &
                               "                UserAnnulation=@UserAnnulation," & System.Environment.NewLine &
                               "                DtEditLivreBovin=@DtEditLivreBovin," & System.Environment.NewLine &
                               "                Categorie=@Categorie," & System.Environment.NewLine &
                               "                NbPages=@NbPages," & System.Environment.NewLine &
                               "                NbBovins=@NbBovins," & System.Environment.NewLine &
                               "                AdhEstElevage=@AdhEstElevage," & System.Environment.NewLine &
                               "                SectCL=@SectCL," & System.Environment.NewLine &
                               "                NbMvtPapier=@NbMvtPapier," & System.Environment.NewLine &
                               "                NbMvtElectronique=@NbMvtElectronique," & System.Environment.NewLine &
                               "                NbMvtIgnore=@NbMvtIgnore," & System.Environment.NewLine &
                               "                TypeFacture=@TypeFacture," & System.Environment.NewLine &
                               "                CdCommande=@CdCommande," & System.Environment.NewLine &
                               "                CdPrestation=@CdPrestation," & System.Environment.NewLine &
                               "                CdLotPaiements=@CdLotPaiements," & System.Environment.NewLine &
                               "                OrdreLotPaiements=@OrdreLotPaiements," & System.Environment.NewLine &
                               "                MoisCL=@MoisCL," & System.Environment.NewLine &
                               "                Observations=@Observations" & System.Environment.NewLine &
                               "            WHERE IdFacture=@IdFacture;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     IF (@MODE='D')" & System.Environment.NewLine &
                               "            DELETE FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "            WHERE IdFacture = @IdFacture;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

        ' Returns every FAC_FACTURE column for the invoices linked to one order through
        ' CdCommande. The name suggests a single result, but nothing in the query limits it, so
        ' several rows come back if several invoices share the order code. A NULL @CdCommande
        ' matches no row, because comparing with NULL with = is never true under the default
        ' ANSI_NULLS setting. An order with no invoice gives an empty result set, not an error, so
        ' callers must check the row count.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_FACTURE_Cde" & System.Environment.NewLine &
                               "       @CdCommande int" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "     SELECT *" & System.Environment.NewLine &
                               "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "     WHERE CdCommande=@CdCommande" & System.Environment.NewLine &
                               "END")

        ' Looks up one invoice by its key IdFacture and returns all columns. Because the key is
        ' the identity value that Action_FAC_FACTURE sets on insert, at most one row matches. An
        ' unknown id gives an empty result set. Callers usually pass the value read back from the
        ' OUTPUT parameter of the 'I' mode, or an IdFacture taken from one of the list procedures
        ' below.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_FACTURE_Id" & System.Environment.NewLine &
                               "       @IdFacture int" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "     SELECT *" & System.Environment.NewLine &
                               "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "     WHERE IdFacture=@IdFacture" & System.Environment.NewLine &
                               "END")

        ' Finds invoices by the three-part reference: order number NumOrdre, two-character year
        ' Annee and organism CdOrganisme. The parameter types match the ones used by
        ' sp_getmax_FAC_FACTURE, which returns the highest NumOrdre for the same year and
        ' organism. This procedure returns every row that matches the three values. Because @Annee
        ' and @CdOrganisme are char, SQL Server pads the shorter value with trailing spaces before
        ' comparing, so 'AB' and 'AB   ' compare as equal.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_FACTURE_NumAnneeOrganisme" & System.Environment.NewLine &
                               "       @NumOrdre smallint," & System.Environment.NewLine &
                               "       @Annee char(2)," & System.Environment.NewLine &
                               "       @CdOrganisme char(5)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "     SELECT *" & System.Environment.NewLine &
                               "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "     WHERE ((NumOrdre=@NumOrdre) AND (Annee=@Annee) AND (CdOrganisme=@CdOrganisme))" & System.Environment.NewLine &
                               "END")

        ' Returns the invoices whose IdFacture appears in the view V_FAC_A_FACTURER for one
        ' account (IdCompte), one analytic reference (RefComptaAnalytique) and one year. Only view
        ' rows with no DtFinRatt count. The query has an inner join and no DISTINCT, so if the
        ' view holds two qualifying rows for the same IdFacture, that invoice comes back twice. An
        ' invoice with no row in the view never appears. The view is filtered on its own Annee
        ' column, not on FAC_FACTURE.Annee.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_AFacturerCompteAnnee" & System.Environment.NewLine &
                               "       @IdCompte int," & System.Environment.NewLine &
                               "       @RefAnalytique varchar(20)," & System.Environment.NewLine &
                               "       @Annee char(2)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "  SELECT dbo.FAC_FACTURE.*" & System.Environment.NewLine &
                               "  FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "  INNER JOIN dbo.V_FAC_A_FACTURER" & System.Environment.NewLine &
                               "        ON dbo.FAC_FACTURE.IdFacture = dbo.V_FAC_A_FACTURER.IdFacture" & System.Environment.NewLine &
                               "  WHERE ((dbo.V_FAC_A_FACTURER.IdCompte=@IdCompte)" & System.Environment.NewLine &
                               "     AND (dbo.V_FAC_A_FACTURER.RefComptaAnalytique=@RefAnalytique)" & System.Environment.NewLine &
                               "     AND (dbo.V_FAC_A_FACTURER.Annee=@Annee)" & System.Environment.NewLine &
                               "     AND (dbo.V_FAC_A_FACTURER.DtFinRatt is NULL));" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

        ' Lists the invoices for one service code (CdPrestation) in one two-character year, with
        ' no order given. For example, @CdPrestation=5 and @Annee='24' returns every row with both
        ' values, whatever its tiers, status or cancellation flag. Cancelled rows (Annule=1) are
        ' not filtered out here, unlike in the validation and title queries further down. A NULL
        ' parameter matches no row.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_AnneePrest" & System.Environment.NewLine &
                               "       @CdPrestation int," & System.Environment.NewLine &
                               "       @Annee char(2)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "     SELECT *" & System.Environment.NewLine &
                               "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "     WHERE ((CdPrestation=@CdPrestation) AND (Annee=@Annee))" & System.Environment.NewLine &
                               "END")

        ' Lists every invoice for one tiers, identified by the triple TypeTiers, CpTiers and
        ' NumTiers, newest first. Rows are sorted on Annee and then DtCreation, both descending.
        ' Annee is char(2), so it is compared as text: '24' ranks above '23', and '05' ranks below
        ' '23'. Rows of the same year come out with the latest creation date first. Equal year and
        ' date leave the relative order to the database.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_Tiers" & System.Environment.NewLine &
                               "       @TypeTiers int," & System.Environment.NewLine &
                               "       @CpTiers char(2)," & System.Environment.NewLine &
                               "       @NumTiers char(8)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "     SELECT *" & System.Environment.NewLine &
                               "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "     WHERE ((TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (Numtiers=@NumTiers)) ORDER BY Annee DESC, DtCreation DESC" & System.Environment.NewLine &
                               "END")

        ' Narrows the tiers lookup above to one service code and one year by adding CdPrestation
        ' and Annee to the filter. Unlike sp_getcol_FAC_FACTURE_Tiers there is no ORDER BY, so the
        ' order of the returned rows is not fixed. Callers that need a stable order must sort the
        ' rows themselves. As in the other queries, cancelled invoices are included.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_TiersAnneePrest" & System.Environment.NewLine &
                               "       @TypeTiers int," & System.Environment.NewLine &
                               "       @CpTiers char(2)," & System.Environment.NewLine &
                               "       @NumTiers char(8)," & System.Environment.NewLine &
                               "       @CdPrestation int," & System.Environment.NewLine &
                               "       @Annee char(2)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "     SELECT *" & System.Environment.NewLine &
                               "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "     WHERE ((TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (Numtiers=@NumTiers) AND (CdPrestation=@CdPrestation) AND (Annee=@Annee))" & System.Environment.NewLine &
                               "END")

        ' Reads from the view V_FAC_FACTURE, not the base table, because it filters on
        ' CategoriePrestation, a column the procedure only takes from that view. It returns the
        ' view's columns (SELECT *), so the result shape follows the view definition rather than
        ' FAC_FACTURE. @CatPrest is compared exactly with =, so no wildcards apply. The filter is
        ' tiers plus year plus service category. Cancelled rows are not excluded.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_Cotisation_TiersAnnee" & System.Environment.NewLine &
                               "       @TypeTiers int," & System.Environment.NewLine &
                               "       @CpTiers char(2)," & System.Environment.NewLine &
                               "       @NumTiers char(8)," & System.Environment.NewLine &
                               "       @Annee char(2)," & System.Environment.NewLine &
                               "       @CatPrest varchar(5)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "     SELECT *" & System.Environment.NewLine &
                               "     FROM dbo.V_FAC_FACTURE" & System.Environment.NewLine &
                               "     WHERE ((TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (Numtiers=@NumTiers) AND (CategoriePrestation=@CatPrest) AND (Annee=@Annee))" & System.Environment.NewLine &
                               "END")

        ' Builds the list of invoices for one year, organism and service category that pass these
        ' tests: not cancelled, DtMiseEnFact set, no CdDemandeFact and no DtTitre. Each must also
        ' have either no payment, or a payment with DtValidation set and no CdBordereau. The LEFT
        ' JOIN keeps invoices without payments, where IdPaiement comes back NULL. The payment test
        ' is checked row by row, so one matching payment is enough. Example: payments P1 (not
        ' validated) and P2 (validated, no bordereau) make P2's row match and the invoice is kept.
        ' DISTINCT folds the rows of several matching payments into one id.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_CotisationForValidation" & System.Environment.NewLine &
                               "       @Annee char(2)," & System.Environment.NewLine &
                               "       @CdOrganisme varchar(5)," & System.Environment.NewLine &
                               "       @CatPrest varchar(5)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     WITH" & System.Environment.NewLine &
                               "     tmpListeCot /* Recherche des cotisations selon les critères définis */" & System.Environment.NewLine &
                               "     AS (" & System.Environment.NewLine &
                               "         SELECT DISTINCT dbo.V_FAC_FACTURE.IdFacture" & System.Environment.NewLine &
                               "         FROM dbo.V_FAC_FACTURE" & System.Environment.NewLine &
                               "         LEFT JOIN dbo.FAC_PAIEMENT ON dbo.V_FAC_FACTURE.IdFacture = dbo.FAC_PAIEMENT.CdFacture" & System.Environment.NewLine &
                               "         WHERE (" & System.Environment.NewLine &
                               "                (dbo.V_FAC_FACTURE.Annee=@Annee)" & System.Environment.NewLine &
                               "                AND" & System.Environment.NewLine &
                               "                (dbo.V_FAC_FACTURE.CategoriePrestation=@CatPrest)" & System.Environment.NewLine &
                               "                AND" & System.Environment.NewLine &
                               "                (dbo.V_FAC_FACTURE.CdOrganisme=@CdOrganisme)" & System.Environment.NewLine &
                               "                AND" & System.Environment.NewLine &
                               "                (dbo.V_FAC_FACTURE.Annule=0)" & System.Environment.NewLine &
                               "                AND" & System.Environment.NewLine &
                               "                (dbo.V_FAC_FACTURE.DtMiseEnFact Is Not Null)" & System.Environment.NewLine &
                               "                AND" & System.Environment.NewLine &
                               "                (dbo.V_FAC_FACTURE.CdDemandeFact Is Null)" & System.Environment.NewLine &
                               "                AND" & System.Environment.NewLine &
                               "                (dbo.V_FAC_FACTURE.DtTitre Is Null)" & System.Environment.NewLine &
                               "                AND (" & System.Environment.NewLine &
                               "                     (dbo.FAC_PAIEMENT.IdPaiement Is Null)" & System.Environment.NewLine &
                               "                     OR (" & System.Environment.NewLine &
                               "                         (dbo.FAC_PAIEMENT.IdPaiement Is Not Null)" & System.Environment.NewLine &
                               "                         AND" & System.Environment.NewLine &
                               "                         (dbo.FAC_PAIEMENT.DtValidation Is Not Null)" & System.Environment.NewLine &
                               "                         AND" & System.Environment.NewLine &
                               "                         (dbo.FAC_PAIEMENT.CdBordereau Is Null)" & System.Environment.NewLine &
                               "                        )" & System.Environment.NewLine &
                               "                     )" & System.Environment.NewLine &
                               "                )" & System.Environment.NewLine &
                               "        )" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     /* Renvoi des résultats selon les critères */" & System.Environment.NewLine &
                               "     SELECT dbo.FAC_FACTURE.*" & System.Environment.NewLine &
                               "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "     INNER JOIN tmpListeCot" & System.Environment.NewLine &
                               "     ON (tmpListeCot.IdFacture = dbo.FAC_FACTURE.IdFacture)" & System.Environment.NewLine &
                               "     ORDER BY dbo.FAC_FACTURE.NumOrdre ASC;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

        ' Returns the invoices attached to one billing request through CdDemandeFact. Invoices
        ' whose CdDemandeFact is NULL never match any parameter value, including NULL. They are
        ' the ones sp_getcol_FAC_FACTURE_CotisationForValidation can pick up, since that query
        ' requires CdDemandeFact to be NULL. No order is given for the returned rows.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_DemFact" & System.Environment.NewLine &
                               "       @CdDemandeFact int" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "     SELECT *" & System.Environment.NewLine &
                               "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "     WHERE CdDemandeFact=@CdDemandeFact" & System.Environment.NewLine &
                               "END")

        ' Returns the invoices that belong to one payment batch through CdLotPaiements. The
        ' position of each invoice in the batch, OrdreLotPaiements, is returned with the other
        ' columns but not used for sorting, so callers must sort on it if they need batch order.
        ' sp_getexists_FAC_FACTURE_OrdrePourLotPaiements checks that such a position is not
        ' already taken.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_LotPaiements" & System.Environment.NewLine &
                               "       @CdLotPaiements int" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "     SELECT *" & System.Environment.NewLine &
                               "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "     WHERE CdLotPaiements=@CdLotPaiements" & System.Environment.NewLine &
                               "END")

        ' Returns invoices with a title issued in year @AnneeTitre: DtTitre set, not cancelled,
        ' and organism matched with LIKE, so a pattern such as '%' matches every organism.
        ' @TestPaye=0 skips the payment filter. With @TestPaye=1 and @EstPaye=1 an invoice counts
        ' as paid if ResteAPayer is 0 or Statut is 'PA'. For example, ResteAPayer=15 with
        ' Statut='PA' passes. With @EstPaye=0 it needs ResteAPayer above 0 and Statut not 'PA'. A
        ' NULL ResteAPayer fails the unpaid test and passes the paid test only through Statut. The
        ' rows are sorted by NumTitre.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_TitreEmis" & System.Environment.NewLine &
                               "       @AnneeTitre char(2)," & System.Environment.NewLine &
                               "       @CdOrganisme varchar(5)," & System.Environment.NewLine &
                               "       @TestPaye bit," & System.Environment.NewLine &
                               "       @EstPaye bit" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     WITH" & System.Environment.NewLine &
                               "     tmpListeTitres /* Recherche des factures non annulées avec titre selon les critères définis */" & System.Environment.NewLine &
                               "     AS (" & System.Environment.NewLine &
                               "         SELECT dbo.V_FAC_FACTURE.IdFacture," & System.Environment.NewLine &
                               "                dbo.V_FAC_FACTURE.Statut," & System.Environment.NewLine &
                               "                dbo.V_FAC_FACTURE.ResteAPayer" & System.Environment.NewLine &
                               "         FROM dbo.V_FAC_FACTURE" & System.Environment.NewLine &
                               "         WHERE (" & System.Environment.NewLine &
                               "                (dbo.V_FAC_FACTURE.AnneeTitre=@AnneeTitre)" & System.Environment.NewLine &
                               "                AND" & System.Environment.NewLine &
                               "                (dbo.V_FAC_FACTURE.DtTitre is not NULL)" & System.Environment.NewLine &
                               "                AND" & System.Environment.NewLine &
                               "                (dbo.V_FAC_FACTURE.Annule=0)" & System.Environment.NewLine &
                               "                AND" & System.Environment.NewLine &
                               "                (dbo.V_FAC_FACTURE.CdOrganisme like @CdOrganisme)" & System.Environment.NewLine &
                               "               )" & System.Environment.NewLine &
                               "        )," & System.Environment.NewLine &
                               "     tmpFiltrePaye /* Recherche des factures si filtre sur paiement */" & System.Environment.NewLine &
                               "     AS (" & System.Environment.NewLine &
                               "         SELECT *" & System.Environment.NewLine &
                               "         FROM tmpListeTitres" & System.Environment.NewLine &
                               "         WHERE (" & System.Environment.NewLine &
                               "                (@TestPaye=1)" & System.Environment.NewLine &
                               "                AND" & System.Environment.NewLine &
                               "                (" & System.Environment.NewLine &
                               "                 ((@EstPaye=1) AND ((tmpListeTitres.ResteAPayer=0) OR (tmpListeTitres.Statut='PA')))" & System.Environment.NewLine &
                               "                 OR" & System.Environment.NewLine &
                               "                 ((@EstPaye=0) AND (tmpListeTitres.ResteAPayer>0) AND (tmpListeTitres.Statut<>'PA'))" & System.Environment.NewLine &
                               "                )" & System.Environment.NewLine &
                               "               )" & System.Environment.NewLine &
                               "               OR" & System.Environment.NewLine &
                               "               (@TestPaye=0)" & System.Environment.NewLine &
                               "        )" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     /* Renvoi des résultats selon les critères */" & System.Environment.NewLine &
                               "     SELECT dbo.FAC_FACTURE.*" & System.Environment.NewLine &
                               "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "     INNER JOIN tmpFiltrePaye" & System.Environment.NewLine &
                               "     ON (tmpFiltrePaye.IdFacture = dbo.FAC_FACTURE.IdFacture)" & System.Environment.NewLine &
                               "     ORDER BY dbo.FAC_FACTURE.NumTitre ASC;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

        ' Counts the other invoices that already use title number @NumTitre in title year
        ' @CdAnneeTitre. The IdFacture<>@IdFacture test leaves out the invoice being checked, so
        ' re-saving an invoice with its own number gives 0 and not 1. For a row not yet inserted,
        ' pass an IdFacture that matches no row, so that every existing holder is counted. The
        ' result is a single count in an unnamed column; any value above 0 means the number is
        ' taken. Invoices with a NULL NumTitre or AnneeTitre never count.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getexists_FAC_FACTURE_NumTitre" & System.Environment.NewLine &
                               "       @CdAnneeTitre char(2)," & System.Environment.NewLine &
                               "       @NumTitre smallint," & System.Environment.NewLine &
                               "       @IdFacture int" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "     SELECT count(*)" & System.Environment.NewLine &
                               "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "     WHERE ((AnneeTitre=@CdAnneeTitre) AND (NumTitre=@NumTitre) AND (IdFacture<>@IdFacture))" & System.Environment.NewLine &
                               "END")

        ' Counts the other invoices in batch @CdLotPaiements that already have position
        ' @OrdreLotPaiements. It excludes @IdFacture in the same way as the title-number check
        ' above. Example: if invoices 10 and 11 both hold position 3 in batch 7, checking invoice
        ' 10 returns 1 and checking a new invoice returns 2. The procedure only reports the count
        ' and does not stop duplicates; it is up to the caller to act on a count above 0.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getexists_FAC_FACTURE_OrdrePourLotPaiements" & System.Environment.NewLine &
                               "       @CdLotPaiements int," & System.Environment.NewLine &
                               "       @OrdreLotPaiements smallint," & System.Environment.NewLine &
                               "       @IdFacture int" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "     SELECT count(*)" & System.Environment.NewLine &
                               "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "     WHERE ((CdLotPaiements=@CdLotPaiements) AND (OrdreLotPaiements=@OrdreLotPaiements) AND (IdFacture<>@IdFacture))" & System.Environment.NewLine &
                               "END")

        ' Returns the highest NumOrdre used for one organism and year, as a single unnamed column.
        ' For example, rows numbered 3 and 7 for organism 'AB123' and year '24' give 7. With no
        ' matching rows MAX still returns one row, whose value is NULL, so callers must handle
        ' NULL instead of expecting an empty result. Cancelled invoices still count toward the
        ' maximum, because nothing filters on Annule.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getmax_FAC_FACTURE" & System.Environment.NewLine &
                               "       @CdOrganisme char(5)," & System.Environment.NewLine &
                               "       @Annee char(2)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "     SELECT Max(NumOrdre)" & System.Environment.NewLine &
                               "     FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                               "     WHERE ((Annee=@Annee) AND (CdOrganisme=@CdOrganisme))" & System.Environment.NewLine &
                               "END")
    End Sub

End Class
End Namespace
