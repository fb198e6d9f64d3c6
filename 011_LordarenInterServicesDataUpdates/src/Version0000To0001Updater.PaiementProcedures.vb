' Defines the stored procedures that sit on top of the invoicing tables for payment batches,
' payments, accounting-list versions, edition history, edition types, and article and service
' categories. Each private method groups the procedures for one table or view. It builds every
' CREATE PROCEDURE script as one string and passes it to EnqueueWithInfo, inherited from
' BaseSqlServerUpdater. Each script is handed over on its own, which fits SQL Server's rule that
' CREATE PROCEDURE must open its batch. Several tables get an Action_ procedure that inserts,
' updates or deletes according to a one-character mode, plus read procedures prefixed sp_get,
' sp_getcol, sp_getmax, sp_getexists or sp_getused. The methods share no state of their own; the
' only order they set is the order of the calls inside each method.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    Partial Friend NotInheritable Class Version0000To0001Updater
        Inherits BaseSqlServerUpdater

#Region "Version 0.1"

        ''' <summary>
        ''' Queues the four procedures for FAC_LOTPAIEMENTS: a write procedure keyed by
        ''' IdLotPaiements, a single-row read by that id, and two reads scoped to an organisme and
        ''' year pair. Each one uses plain CREATE PROCEDURE rather than CREATE OR ALTER, so running
        ''' a script where a procedure of the same name already exists makes SQL Server raise an
        ''' error instead of replacing it.
        ''' </summary>
        Private Sub sp_FAC_LOTPAIEMENTS()
            ' Mode 'I' inserts a row and returns the new key through @IdLotPaiements using
            ' SCOPE_IDENTITY, which reports the identity produced in this scope and not one made
            ' by a trigger. Modes 'U' and 'D' instead read @IdLotPaiements as the row to act on.
            ' The three IF tests are independent, but one @MODE value can satisfy at most one of
            ' them. Any other value, such as 'X', runs nothing and raises no error. Update
            ' rewrites every column, so a NULL passed for any of them overwrites the stored value.
            EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_LOTPAIEMENTS" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdLotPaiements int OUTPUT," & Environment.NewLine &
                            "       @CdCompte int," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdAnnee char(2)," & Environment.NewLine &
                            "       @NumLot smallint," & Environment.NewLine &
                            "       @DtCreation datetime," & Environment.NewLine &
                            "       @Commentaire varchar(255)," & Environment.NewLine &
                            "       @DtCompta datetime" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_LOTPAIEMENTS" & Environment.NewLine &
                            "                   (CdOrganisme," & Environment.NewLine &
                            "                    CdAnnee," & Environment.NewLine &
                            "                    NumLot," & Environment.NewLine &
                            "                    CdCompte," & Environment.NewLine &
                            "                    DtCreation," & Environment.NewLine &
                            "                    Commentaire," & Environment.NewLine &
                            "                    DtCompta)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CdOrganisme," & Environment.NewLine &
                            "                    @CdAnnee," & Environment.NewLine &
                            "                    @NumLot," & Environment.NewLine &
                            "                    @CdCompte," & Environment.NewLine &
                            "                    @DtCreation," & Environment.NewLine &
                            "                    @Commentaire," & Environment.NewLine &
                            "                    @DtCompta);" & Environment.NewLine &
                            "            SET @IdLotPaiements = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_LOTPAIEMENTS" & Environment.NewLine &
                            "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                CdAnnee=@CdAnnee," & Environment.NewLine &
                            "                NumLot=@NumLot," & Environment.NewLine &
                            "                CdCompte=@CdCompte," & Environment.NewLine &
                            "                DtCreation=@DtCreation," & Environment.NewLine &
                            "                Commentaire=@Commentaire," & Environment.NewLine &
                            "                DtCompta=@DtCompta" & Environment.NewLine &
                            "            WHERE IdLotPaiements=@IdLotPaiements;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_LOTPAIEMENTS" & Environment.NewLine &
                            "            WHERE IdLotPaiements = @IdLotPaiements;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' Returns the full FAC_LOTPAIEMENTS row whose IdLotPaiements matches, or an empty
            ' result set when no row has that id.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_LOTPAIEMENTS" & Environment.NewLine &
                            "       @IdLotPaiements int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_LOTPAIEMENTS" & Environment.NewLine &
                            "     WHERE IdLotPaiements=@IdLotPaiements" & Environment.NewLine &
                            "END")

            ' Lists every batch for one organisme and year, highest batch number first: with
            ' NumLot values 1, 2 and 5 the rows come back as 5, 2, 1. Both parameters are compared
            ' by equality, so a NULL in either matches no row under the default ANSI_NULLS
            ' setting.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_LOTPAIEMENTS" & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdAnnee char(2)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_LOTPAIEMENTS" & Environment.NewLine &
                            "     WHERE ((CdOrganisme=@CdOrganisme) AND (CdAnnee=@CdAnnee)) ORDER BY NumLot DESC" & Environment.NewLine &
                            "END")

            ' Returns one value, the highest NumLot for the organisme and year: for NumLot 1, 2
            ' and 5 the result is 5. When the pair has no batches, MAX yields NULL rather than 0,
            ' so a caller that adds 1 to get the next number must handle NULL first.
            ' Action_FAC_LOTPAIEMENTS stores whatever NumLot it is given, and NumLot is a
            ' smallint, so numbers stop at 32767.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getmax_FAC_LOTPAIEMENTS" & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdAnnee char(2)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT Max(NumLot)" & Environment.NewLine &
                            "     FROM dbo.FAC_LOTPAIEMENTS" & Environment.NewLine &
                            "     WHERE ((CdAnnee=@CdAnnee) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine &
                            "END")
        End Sub

        ''' <summary>
        ''' Queues the procedures for FAC_PAIEMENT: the write procedure, a read by id, and three
        ''' collection reads. Two of those reads join FAC_FACTURE on FAC_PAIEMENT.CdFacture =
        ''' FAC_FACTURE.IdFacture so they can sort or filter by invoice columns.
        ''' </summary>
        Private Sub sp_FAC_PAIEMENT()
            ' Follows the same mode pattern as Action_FAC_LOTPAIEMENTS. 'I' inserts the nine data
            ' columns and returns the new IdPaiement from SCOPE_IDENTITY; 'U' rewrites all nine
            ' for the given IdPaiement; 'D' removes the row; any other mode does nothing. Because
            ' 'U' sets every column, a caller changing only CdBordereau must still pass the
            ' current values of the other eight, or they are overwritten, NULL included.
            ' MontantPaye is money, which keeps four decimal places.
            EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_PAIEMENT" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdPaiement int OUTPUT," & Environment.NewLine &
                            "       @CdFacture int," & Environment.NewLine &
                            "       @DtPaiement datetime," & Environment.NewLine &
                            "       @MontantPaye money," & Environment.NewLine &
                            "       @CdTypePaiement char(1)," & Environment.NewLine &
                            "       @DtValidation datetime," & Environment.NewLine &
                            "       @CdTypeValidation char(1)," & Environment.NewLine &
                            "       @CdBordereau int," & Environment.NewLine &
                            "       @Detail varchar(50)," & Environment.NewLine &
                            "       @EstAutomatique bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_PAIEMENT" & Environment.NewLine &
                            "                   (CdFacture," & Environment.NewLine &
                            "                    DtPaiement," & Environment.NewLine &
                            "                    MontantPaye," & Environment.NewLine &
                            "                    CdTypePaiement," & Environment.NewLine &
                            "                    DtValidation," & Environment.NewLine &
                            "                    CdTypeValidation," & Environment.NewLine &
                            "                    CdBordereau," & Environment.NewLine &
                            "                    Detail," & Environment.NewLine &
                            "                    EstAutomatique)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CdFacture," & Environment.NewLine &
                            "                    @DtPaiement," & Environment.NewLine &
                            "                    @MontantPaye," & Environment.NewLine &
                            "                    @CdTypePaiement," & Environment.NewLine &
                            "                    @DtValidation," & Environment.NewLine &
                            "                    @CdTypeValidation," & Environment.NewLine &
                            "                    @CdBordereau," & Environment.NewLine &
                            "                    @Detail," & Environment.NewLine &
                            "                    @EstAutomatique);" & Environment.NewLine &
                            "            SET @IdPaiement = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_PAIEMENT" & Environment.NewLine &
                            "            SET CdFacture=@CdFacture," & Environment.NewLine &
                            "                DtPaiement=@DtPaiement," & Environment.NewLine &
                            "                MontantPaye=@MontantPaye," & Environment.NewLine &
                            "                CdTypePaiement=@CdTypePaiement," & Environment.NewLine &
                            "                DtValidation=@DtValidation," & Environment.NewLine &
                            "                CdTypeValidation=@CdTypeValidation," & Environment.NewLine &
                            "                CdBordereau=@CdBordereau," & Environment.NewLine &
                            "                Detail=@Detail," & Environment.NewLine &
                            "                EstAutomatique=@EstAutomatique" & Environment.NewLine &
                            "            WHERE IdPaiement=@IdPaiement;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_PAIEMENT" & Environment.NewLine &
                            "            WHERE IdPaiement = @IdPaiement;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' Reads one payment by IdPaiement; an empty result means the id is unknown.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_PAIEMENT" & Environment.NewLine &
                            "       @IdPaiement int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_PAIEMENT" & Environment.NewLine &
                            "     WHERE IdPaiement=@IdPaiement" & Environment.NewLine &
                            "END")

            ' Lists the payments attached to one bordereau, ordered by their invoice's NumOrdre,
            ' smallest first. The INNER JOIN leaves out any payment whose CdFacture has no
            ' matching FAC_FACTURE row, and only FAC_PAIEMENT columns are returned despite the
            ' join. Passing NULL for @CdBordereau returns nothing under default ANSI_NULLS, so
            ' payments without a bordereau cannot be listed this way.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_PAIEMENT_Bordereau" & Environment.NewLine &
                            "       @CdBordereau int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT dbo.FAC_PAIEMENT.*" & Environment.NewLine &
                            "     FROM dbo.FAC_PAIEMENT INNER JOIN dbo.FAC_FACTURE ON dbo.FAC_PAIEMENT.CdFacture = dbo.FAC_FACTURE.IdFacture" & Environment.NewLine &
                            "     WHERE dbo.FAC_PAIEMENT.CdBordereau=@CdBordereau ORDER BY dbo.FAC_FACTURE.NumOrdre ASC" & Environment.NewLine &
                            "END")

            ' Lists all payments recorded against one invoice. There is no ORDER BY, so the row
            ' order is not defined and a caller needing dates in sequence must sort on DtPaiement
            ' itself.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_PAIEMENT_Facture" & Environment.NewLine &
                            "       @CdFacture int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_PAIEMENT" & Environment.NewLine &
                            "     WHERE CdFacture=@CdFacture" & Environment.NewLine &
                            "END")

            ' Selects the payments with the given validation type whose CdBordereau is still NULL
            ' and whose invoice matches the year, service and organisme. The year filter reads
            ' FAC_FACTURE.Annee, not a payment column, so a payment follows its invoice's year
            ' whatever its DtPaiement. Once Action_FAC_PAIEMENT in mode 'U' writes a CdBordereau,
            ' the payment drops out of this list and appears in sp_getcol_FAC_PAIEMENT_Bordereau
            ' instead.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_PAIEMENT_ValideForBordereau" & Environment.NewLine &
                            "       @CdTypeValidation char(1)," & Environment.NewLine &
                            "       @Annee char(2)," & Environment.NewLine &
                            "       @CdPrestation int," & Environment.NewLine &
                            "       @CdOrganisme char(5)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT dbo.FAC_PAIEMENT.*" & Environment.NewLine &
                            "     FROM dbo.FAC_PAIEMENT INNER JOIN dbo.FAC_FACTURE ON dbo.FAC_PAIEMENT.CdFacture = dbo.FAC_FACTURE.IdFacture" & Environment.NewLine &
                            "     WHERE ((dbo.FAC_PAIEMENT.CdTypeValidation=@CdTypeValidation) AND (dbo.FAC_FACTURE.Annee=@Annee) AND (dbo.FAC_FACTURE.CdPrestation=@CdPrestation) AND (dbo.FAC_FACTURE.CdOrganisme=@CdOrganisme) AND (dbo.FAC_PAIEMENT.CdBordereau is NULL))" & Environment.NewLine &
                            "END")
        End Sub

        ''' <summary>
        ''' Queues the procedures for FAC_VERSION_LISTE_COMPTA. Its rows are addressed by the triple
        ''' CdOrganisme, CdAnnee and NumVersion instead of a generated id, so none of these
        ''' procedures returns a new key.
        ''' </summary>
        Private Sub sp_FAC_VERSION_LISTE_COMPTA()
            ' Unlike the payment write procedures, insert mode stores exactly the key values the
            ' caller passes and has no OUTPUT parameter, so the caller picks NumVersion itself,
            ' for example one above the sp_getmax_FAC_VERSION_LISTE_COMPTA result. Update mode
            ' changes only DtEditVersion and leaves the key triple fixed. NumVersion is a tinyint,
            ' limited to 0 through 255.
            EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdAnnee char(2)," & Environment.NewLine &
                            "       @NumVersion tinyint," & Environment.NewLine &
                            "       @DtEditVersion datetime" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                            "                   (CdOrganisme," & Environment.NewLine &
                            "                    CdAnnee," & Environment.NewLine &
                            "                    NumVersion," & Environment.NewLine &
                            "                    DtEditVersion)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CdOrganisme," & Environment.NewLine &
                            "                    @CdAnnee," & Environment.NewLine &
                            "                    @NumVersion," & Environment.NewLine &
                            "                    @DtEditVersion)" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                            "            SET DtEditVersion=@DtEditVersion" & Environment.NewLine &
                            "            WHERE ((CdOrganisme=@CdOrganisme) AND (CdAnnee=@CdAnnee) AND (NumVersion=@NumVersion));" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                            "            WHERE ((CdOrganisme=@CdOrganisme) AND (CdAnnee=@CdAnnee) AND (NumVersion=@NumVersion));" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' Matches on CdAnnee and NumVersion only and takes no organisme parameter. When
            ' several organismes share the same year and version number, every one of their rows
            ' is returned.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                            "       @CdAnnee char(2)," & Environment.NewLine &
                            "       @NumVersion tinyint" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                            "     WHERE CdAnnee=@CdAnnee AND NumVersion=@NumVersion" & Environment.NewLine &
                            "END")


            ' Lists every version of a year in ascending NumVersion order, across all organismes;
            ' versions 3, 1 and 2 come back as 1, 2, 3.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                            "       @CdAnnee char(2)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                            "     WHERE CdAnnee=@CdAnnee ORDER BY NumVersion ASC;" & Environment.NewLine &
                            "END")

            ' Returns the highest NumVersion recorded for the year across all organismes, or NULL
            ' when the year has none. With versions 1, 2 and 3 under one organisme and 4 under
            ' another, the result is 4 for both organismes.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getmax_FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                            "       @CdAnnee char(2)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT Max(NumVersion)" & Environment.NewLine &
                            "     FROM dbo.FAC_VERSION_LISTE_COMPTA" & Environment.NewLine &
                            "     WHERE CdAnnee=@CdAnnee" & Environment.NewLine &
                            "END")
        End Sub

#End Region

        ''' <summary>
        ''' Queues four read-only procedures over V_FAC_EDI_HISTO; this method creates no write
        ''' procedure for it. Every filter is an equality test, so each parameter must be non-NULL
        ''' to match any row.
        ''' </summary>
        Private Sub sp_V_FAC_EDI_HISTO()

            ' Fetches the row identified by the pair IdEditHisto and Rang. Rang is a tinyint
            ' parameter, so only ranks from 0 to 255 can be requested.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_V_FAC_EDI_HISTO" & Environment.NewLine &
                            "       @IdEditHisto int," & Environment.NewLine &
                            "       @Rang tinyint" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.V_FAC_EDI_HISTO" & Environment.NewLine &
                            "     WHERE ((IdEditHisto=@IdEditHisto) AND (Rang=@Rang))" & Environment.NewLine &
                            "END")

            ' Lists every history row for one third party, identified by TypeTiers, CpTiers and
            ' NumTiers together. CpTiers and NumTiers are fixed-length char, and SQL Server
            ' ignores trailing spaces when comparing, so '12' and '12' followed by spaces match
            ' the same NumTiers.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_V_FAC_EDI_HISTO_Tiers" & Environment.NewLine &
                            "       @TypeTiers int," & Environment.NewLine &
                            "       @CpTiers char(2)," & Environment.NewLine &
                            "       @NumTiers char(8)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.V_FAC_EDI_HISTO" & Environment.NewLine &
                            "     WHERE ((TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers))" & Environment.NewLine &
                            "END")

            ' Uses the same filter as sp_getcol_V_FAC_EDI_HISTO_Tiers with CdOrganisme added, so
            ' for the same third party its result is always a subset of that procedure's result.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_V_FAC_EDI_HISTO_TiersOrganisme" & Environment.NewLine &
                            "       @TypeTiers int," & Environment.NewLine &
                            "       @CpTiers char(2)," & Environment.NewLine &
                            "       @NumTiers char(8)," & Environment.NewLine &
                            "       @CdOrganisme char(5)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.V_FAC_EDI_HISTO" & Environment.NewLine &
                            "     WHERE ((TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine &
                            "END")

            ' Lists the history rows tied to one external link, identified by the pair ExtLinkID
            ' and ExtLinkType. The same ExtLinkID under a different ExtLinkType matches nothing
            ' here.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_V_FAC_EDI_HISTO_ExtLink" & Environment.NewLine &
                            "       @ExtLinkID int," & Environment.NewLine &
                            "       @ExtLinkType tinyint" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "  SELECT *" & Environment.NewLine &
                            "  FROM dbo.V_FAC_EDI_HISTO" & Environment.NewLine &
                            "  WHERE ((ExtLinkID=@ExtLinkID) AND (ExtLinkType=@ExtLinkType))" & Environment.NewLine &
                            "END")

        End Sub

        ''' <summary>
        ''' Queues a single write procedure for FAC_EDI_TYPEEDITION, with no companion read
        ''' procedure in this method.
        ''' </summary>
        Private Sub sp_FAC_EDI_TYPEEDITION()

            ' IdEdition is an ordinary input, not OUTPUT, and the insert stores the caller's
            ' value, so the caller chooses every key. Update changes only Libelle for that
            ' IdEdition. Any mode other than 'I', 'U' or 'D' has no effect and raises no error.
            EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_EDI_TYPEEDITION" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdEdition int," & Environment.NewLine &
                            "       @Libelle varchar(100)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "     BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_EDI_TYPEEDITION" & Environment.NewLine &
                            "                   (IdEdition," & Environment.NewLine &
                            "                    Libelle)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@IdEdition," & Environment.NewLine &
                            "                    @Libelle);" & Environment.NewLine &
                            "     END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_EDI_TYPEEDITION" & Environment.NewLine &
                            "            SET Libelle=@Libelle" & Environment.NewLine &
                            "            WHERE IdEdition=@IdEdition;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_EDI_TYPEEDITION" & Environment.NewLine &
                            "            WHERE IdEdition = @IdEdition;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

        End Sub


        ''' <summary>
        ''' Queues the procedures for FAC_CATEGORIE_ARTICLE, whose rows are addressed by IdCategorie
        ''' together with CdOrganisme. The set is a write procedure, a single-row read, two sorted
        ''' lists, and two counting procedures that return a number instead of rows.
        ''' </summary>
        Private Sub sp_FAC_CATEGORIE_ARTICLE()


            ' Insert stores the caller's IdCategorie and CdOrganisme as given. In update mode, the
            ' SET writes IdCategorie and CdOrganisme with the same values the WHERE clause matches
            ' on, so they stay as they were and only LibCategorie changes in effect; a category
            ' cannot be moved to another code or organisme through this procedure. Delete does not
            ' run sp_getused_FAC_CATEGORIE_ARTICLE itself, so any usage check has to happen before
            ' calling it.
            EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_CATEGORIE_ARTICLE" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdCategorie varchar(5)," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @LibCategorie varchar(30)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_CATEGORIE_ARTICLE" & Environment.NewLine &
                            "                   (IdCategorie," & Environment.NewLine &
                            "                    CdOrganisme," & Environment.NewLine &
                            "                    LibCategorie)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@IdCategorie," & Environment.NewLine &
                            "                    @CdOrganisme," & Environment.NewLine &
                            "                    @LibCategorie);" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_CATEGORIE_ARTICLE" & Environment.NewLine &
                            "            SET IdCategorie=@IdCategorie," & Environment.NewLine &
                            "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                LibCategorie=@LibCategorie" & Environment.NewLine &
                            "            WHERE (IdCategorie=@IdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_CATEGORIE_ARTICLE" & Environment.NewLine &
                            "            WHERE (IdCategorie=@IdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' Reads one category by its code and organisme. Both values are needed because every
            ' procedure here addresses a category by IdCategorie together with CdOrganisme.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_CATEGORIE_ARTICLE" & Environment.NewLine &
                            "       @IdCategorie varchar(5)," & Environment.NewLine &
                            "       @CdOrganisme char(5)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_CATEGORIE_ARTICLE" & Environment.NewLine &
                            "     WHERE ((IdCategorie=@IdCategorie) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine &
                            "END")


            ' Lists the categories of every organisme sorted by LibCategorie, with no organisme
            ' filter, so categories from different organismes that share a label sit next to each
            ' other.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_CATEGORIE_ARTICLE_All" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_CATEGORIE_ARTICLE" & Environment.NewLine &
                            "     ORDER BY LibCategorie ASC" & Environment.NewLine &
                            "END")


            ' Lists one organisme's categories sorted by label. Whether case or accents affect
            ' that order depends on the collation of LibCategorie.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_CATEGORIE_ARTICLE_Organisme" & Environment.NewLine &
                            "       @CdOrganisme char(5)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_CATEGORIE_ARTICLE" & Environment.NewLine &
                            "     WHERE CdOrganisme=@CdOrganisme ORDER BY LibCategorie ASC" & Environment.NewLine &
                            "END")

            ' Returns COUNT(*) as a single value rather than rows, so a caller reads it as a
            ' scalar: 0 means no such category in that organisme, and anything higher means it
            ' exists. The parameter order is CdOrganisme then IdCategorie, the reverse of
            ' sp_get_FAC_CATEGORIE_ARTICLE, which matters to callers that bind parameters by
            ' position.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getexists_FAC_CATEGORIE_ARTICLE" & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @IdCategorie varchar(5)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT COUNT(*)" & Environment.NewLine &
                            "     FROM dbo.FAC_CATEGORIE_ARTICLE" & Environment.NewLine &
                            "     WHERE ((CdOrganisme=@CdOrganisme) AND (IdCategorie=@IdCategorie))" & Environment.NewLine &
                            "END")

            ' Counts the rows of FAC_REFERENCE_ARTICLES in the same organisme whose CdCategorie
            ' holds the category code. A result of 3 means three such rows still refer to it when
            ' a caller is about to delete it through Action_FAC_CATEGORIE_ARTICLE in mode 'D'. The
            ' parameter is named @CdCategorie here, not @IdCategorie, so callers binding by name
            ' must use that spelling.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getused_FAC_CATEGORIE_ARTICLE" & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdCategorie varchar(5)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT COUNT(*)" & Environment.NewLine &
                            "     FROM dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine &
                            "     WHERE ((CdOrganisme=@CdOrganisme) AND (CdCategorie=@CdCategorie))" & Environment.NewLine &
                            "END")

        End Sub

        ''' <summary>
        ''' Queues the same six kinds of procedure as sp_FAC_CATEGORIE_ARTICLE.
        ''' FAC_CATEGORIE_PRESTATIONS is the category table, and FAC_PRESTATIONS is the table whose
        ''' CdCategorie column the usage count reads.
        ''' </summary>
        Private Sub sp_FAC_CATEGORIE_PRESTATIONS()

            ' Behaves like Action_FAC_CATEGORIE_ARTICLE: the caller supplies both key columns on
            ' insert, and update rewrites the keys with the values it matches on, so only
            ' LibCategorie changes in effect. Delete runs without consulting
            ' sp_getused_FAC_CATEGORIE_PRESTATIONS. The spellings @IDCategorie and @IdCategorie
            ' refer to the same parameter under a case-insensitive collation, the usual default.
            EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdCategorie varchar(5)," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @LibCategorie varchar(30)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "                   (IdCategorie," & Environment.NewLine &
                            "                    CdOrganisme," & Environment.NewLine &
                            "                    LibCategorie)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@IdCategorie," & Environment.NewLine &
                            "                    @CdOrganisme," & Environment.NewLine &
                            "                    @LibCategorie);" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "            SET IDCategorie=@IDCategorie," & Environment.NewLine &
                            "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                LibCategorie=@LibCategorie" & Environment.NewLine &
                            "            WHERE (IdCategorie=@IdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "            WHERE (IdCategorie=@IdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine &
                            Environment.NewLine &
                            "END")


            ' Reads one service category by code and organisme and returns no row when that pair
            ' is unknown.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "       @IdCategorie varchar(5)," & Environment.NewLine &
                            "       @CdOrganisme char(5)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "     WHERE ((IdCategorie=@IdCategorie) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine &
                            "END")


            ' Lists the service categories of every organisme sorted by label, with no organisme
            ' filter.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_CATEGORIE_PRESTATIONS_All" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "     ORDER BY LibCategorie ASC" & Environment.NewLine &
                            "END")


            ' Lists one organisme's service categories by label. An organisme code shorter than
            ' five characters is space-padded by the char(5) parameter and still matches the
            ' stored value.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_CATEGORIE_PRESTATIONS_Organisme" & Environment.NewLine &
                            "       @CdOrganisme char(5)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "     WHERE CdOrganisme=@CdOrganisme ORDER BY LibCategorie ASC" & Environment.NewLine &
                            "END")

            ' Returns a count that serves as an existence test for a category code within an
            ' organisme: 0 when it is absent. As in the article version, CdOrganisme comes first
            ' in the parameter list, the reverse of sp_get_FAC_CATEGORIE_PRESTATIONS.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getexists_FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @IDCategorie varchar(5)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT COUNT(*)" & Environment.NewLine &
                            "     FROM dbo.FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "     WHERE ((CdOrganisme=@CdOrganisme) AND (IdCategorie=@IdCategorie))" & Environment.NewLine &
                            "END")

            ' Counts the FAC_PRESTATIONS rows in the same organisme that carry the category code
            ' in CdCategorie: 0 means none refer to it, while 2 means two still do. As with the
            ' article counterpart, the code parameter is named @CdCategorie.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getused_FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdCategorie varchar(5)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT COUNT(*)" & Environment.NewLine &
                            "     FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                            "     WHERE ((CdOrganisme=@CdOrganisme) AND (CdCategorie=@CdCategorie))" & Environment.NewLine &
                            "END")
        End Sub

    End Class
End Namespace
