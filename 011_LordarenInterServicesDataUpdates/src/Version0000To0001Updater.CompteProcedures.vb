' Builds the T-SQL text of stored procedures for four tables (FAC_COMPTES, FAC_PREL_AUTO_ECHEANCE,
' FAC_PRESTATIONS and FAC_RATT_COMPTES) and passes each procedure to EnqueueWithInfo as a separate
' string. Each private Sub covers one table. It pairs an Action_ procedure, which inserts, updates
' or deletes according to a one-character @MODE, with read procedures that fetch rows, filter by a
' validity date, count overlapping periods, or count references from other tables. Several
' procedures treat a NULL end date as an open-ended period. Within each Sub the scripts are passed
' in source order, one CREATE PROCEDURE per call.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
Partial Friend NotInheritable Class Version0000To0001Updater
    Inherits BaseSqlServerUpdater

#Region "Procedures"


    ''' <summary>
    ''' Passes nine procedure scripts for FAC_COMPTES. They cover writes, lookups by id or number,
    ''' date-based active filters, an overlap counter for validity periods, and two counters of rows
    ''' in FAC_LOTPAIEMENTS and FAC_DEMANDEFACTURATION that reference an account.
    ''' </summary>
    Private Sub sp_FAC_COMPTES()

        ' @MODE picks the branch: 'I' inserts, 'U' updates by IdCompte, 'D' deletes by IdCompte.
        ' Any other value matches no IF, so the call does nothing and raises no error. Only the
        ' insert branch writes @IdCompte back, using SCOPE_IDENTITY() from the INSERT in this
        ' procedure. For 'U' and 'D' the OUTPUT parameter is only read as the key. An id that
        ' matches no row updates or deletes zero rows without error. Each CREATE PROCEDURE goes in
        ' its own call because SQL Server requires it to be the first statement of a batch.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_COMPTES" & Environment.NewLine &
                           "       @MODE char(1)," & Environment.NewLine &
                           "       @IdCompte int OUTPUT," & Environment.NewLine &
                           "       @NumCompte varchar(10)," & Environment.NewLine &
                           "       @RefComptaAnalytique varchar(20)," & Environment.NewLine &
                           "       @Libelle varchar(50)," & Environment.NewLine &
                           "       @DtDebValidite datetime," & Environment.NewLine &
                           "       @DtFinValidite datetime," & Environment.NewLine &
                           "       @Actif bit," & Environment.NewLine &
                           "       @CdOrganisme char(5)" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     IF (@MODE='I')" & Environment.NewLine &
                           "            BEGIN" & Environment.NewLine &
                           "            INSERT INTO dbo.FAC_COMPTES" & Environment.NewLine &
                           "                   (NumCompte," & Environment.NewLine &
                           "                    RefComptaAnalytique," & Environment.NewLine &
                           "                    Libelle," & Environment.NewLine &
                           "                    DtDebValidite," & Environment.NewLine &
                           "                    DtFinValidite," & Environment.NewLine &
                           "                    Actif," & Environment.NewLine &
                           "                    CdOrganisme)" & Environment.NewLine &
                           "            VALUES" & Environment.NewLine &
                           "                   (@NumCompte," & Environment.NewLine &
                           "                    @RefComptaAnalytique," & Environment.NewLine &
                           "                    @Libelle," & Environment.NewLine &
                           "                    @DtDebValidite," & Environment.NewLine &
                           "                    @DtFinValidite," & Environment.NewLine &
                           "                    @Actif," & Environment.NewLine &
                           "                    @CdOrganisme)" & Environment.NewLine &
                           "            SET @IdCompte = SCOPE_IDENTITY();" & Environment.NewLine &
                           "            END" & Environment.NewLine &
                           Environment.NewLine &
                           "     IF (@MODE='U')" & Environment.NewLine &
                           "            UPDATE dbo.FAC_COMPTES" & Environment.NewLine &
                           "            SET NumCompte=@NumCompte," & Environment.NewLine &
                           "                RefComptaAnalytique=@RefComptaAnalytique," & Environment.NewLine &
                           "                Libelle=@Libelle," & Environment.NewLine &
                           "                DtDebValidite=@DtDebValidite," & Environment.NewLine &
                           "                DtFinValidite=@DtFinValidite," & Environment.NewLine &
                           "                Actif=@Actif," & Environment.NewLine &
                           "                CdOrganisme=@CdOrganisme" & Environment.NewLine &
                           "            WHERE IdCompte=@IdCompte;" & Environment.NewLine &
                           Environment.NewLine &
                           "     IF (@MODE='D')" & Environment.NewLine &
                           "            DELETE FROM dbo.FAC_COMPTES" & Environment.NewLine &
                           "            WHERE IdCompte = @IdCompte;" & Environment.NewLine &
                           Environment.NewLine &
                           "END")

        ' Returns the FAC_COMPTES rows with the given NumCompte and CdOrganisme that are valid at
        ' @Dt. A row is valid when DtDebValidite <= @Dt and DtFinValidite is either NULL or >=
        ' @Dt, so both bounds are inclusive. For example, a row valid from day 10 to day 20
        ' matches @Dt on day 10 or day 20 but not on day 21. Because datetime keeps the time, an
        ' end stored at midnight excludes an @Dt later that same day.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_COMPTES_ActifNumOrganisme" & Environment.NewLine &
                           "       @Dt datetime," & Environment.NewLine &
                           "       @NumCompte varchar(10)," & Environment.NewLine &
                           "       @CdOrganisme char(5)" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     SELECT *" & Environment.NewLine &
                           "     FROM dbo.FAC_COMPTES" & Environment.NewLine &
                           "     WHERE ((((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt))) AND NumCompte=@NumCompte AND CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                           "END")

        ' Fetches one account by IdCompte. If no row has that id, the result set is empty rather
        ' than an error.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_COMPTES_id" & Environment.NewLine &
                           "       @IdCompte int" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     SELECT *" & Environment.NewLine &
                           "     FROM dbo.FAC_COMPTES" & Environment.NewLine &
                           "     WHERE IdCompte=@IdCompte" & Environment.NewLine &
                           "END")

        ' Returns a single COUNT(*) of other rows that share NumCompte and CdOrganisme and whose
        ' validity period overlaps the given one. Rows are excluded by IdCompte <> @IdCompte, so
        ' the caller must pass a non-NULL id: a NULL makes every comparison unknown and the count
        ' 0. With an open end (@DtFinValidite NULL), a row counts if its start is on or after the
        ' new start, its end is on or after the new start, or its end is NULL. For a new open
        ' period from day 10, rows 1–12, 15–20 and 1–open count, while 1–5 does not.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getchevauchement_FAC_COMPTES" & Environment.NewLine &
                           "       @IdCompte int," & Environment.NewLine &
                           "       @DtDebValidite datetime," & Environment.NewLine &
                           "       @DtFinValidite datetime," & Environment.NewLine &
                           "       @NumCompte varchar(10)," & Environment.NewLine &
                           "       @CdOrganisme varchar(10)" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     IF (@DtFinValidite is Null)" & Environment.NewLine &
                           "          BEGIN" & Environment.NewLine &
                           "               SELECT COUNT(*)" & Environment.NewLine &
                           "               FROM dbo.FAC_COMPTES" & Environment.NewLine &
                           "               WHERE ((IdCompte<>@IdCompte) AND (NumCompte=@NumCompte) AND (CdOrganisme=@CdOrganisme) AND (DtDebValidite>=@DtDebValidite)) OR ((IdCompte<>@IdCompte) AND (NumCompte=@NumCompte) AND (CdOrganisme=@CdOrganisme) AND (DtFinValidite>=@DtDebValidite)) OR ((IdCompte<>@IdCompte) AND (NumCompte=@NumCompte) AND (CdOrganisme=@CdOrganisme) AND (DtFinValidite Is Null))" & Environment.NewLine &
                           "          END" & Environment.NewLine &
                           "     ELSE" & Environment.NewLine &
                           "          BEGIN" & Environment.NewLine &
                           "               SELECT COUNT(*)" & Environment.NewLine &
                           "               FROM dbo.FAC_COMPTES" & Environment.NewLine &
                           "               WHERE ((IdCompte<>@IdCompte) AND (NumCompte=@NumCompte) AND (CdOrganisme=@CdOrganisme) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite>=@DtDebValidite)) OR ((IdCompte<>@IdCompte) AND (NumCompte=@NumCompte) AND (CdOrganisme=@CdOrganisme) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite is null))" & Environment.NewLine &
                           "          END" & Environment.NewLine &
                           "END")

        ' Same inclusive validity test as the NumCompte/organisme lookup, but with no other
        ' filter. It returns every account valid at @Dt, in unspecified order since there is no
        ' ORDER BY.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_COMPTES_Actif" & Environment.NewLine &
                           "       @Dt datetime" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     SELECT *" & Environment.NewLine &
                           "     FROM dbo.FAC_COMPTES" & Environment.NewLine &
                           "     WHERE (((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt)))" & Environment.NewLine &
                           "END")

        ' Returns accounts of one organisme that are valid at @Dt. A row matches when its start is
        ' on or before @Dt and its end is NULL or on or after @Dt. A row starting after @Dt never
        ' matches, even if its end is NULL.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_COMPTES_ActifOrganisme" & Environment.NewLine &
                           "       @Dt datetime," & Environment.NewLine &
                           "       @CdOrganisme char(5)" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     SELECT *" & Environment.NewLine &
                           "     FROM dbo.FAC_COMPTES" & Environment.NewLine &
                           "     WHERE ((((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt))) AND CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                           "END")

        ' Lists every account sorted by NumCompte. Because NumCompte is varchar, the sort is
        ' textual: "10" comes before "9", and ties follow the column collation.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_COMPTES_All" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     SELECT *" & Environment.NewLine &
                           "     FROM dbo.FAC_COMPTES" & Environment.NewLine &
                           "     ORDER BY NumCompte ASC" & Environment.NewLine &
                           "END")

        ' Counts rows that use account @CdCompte at a creation date outside a proposed validity
        ' period and returns the total as NbIncoherent. With an open end, only creations before
        ' @DtDebValidite count in both tables. With a closed end, FAC_LOTPAIEMENTS rows also count
        ' when created after @DtFinValidite. For a period of day 10 to day 20, a lot created on
        ' day 25 counts, and so does a lot created on day 5. Since each COUNT(*) is never NULL,
        ' @Nb is always a number, and 0 means nothing falls outside.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getIncoherent_FAC_COMPTES" & Environment.NewLine &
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
                           "               FROM dbo.FAC_LOTPAIEMENTS" & Environment.NewLine &
                           "               WHERE ((CdCompte=@CdCompte) AND (DtCreation<@DtDebValidite)))" & Environment.NewLine &
                           Environment.NewLine &
                           "               SET @Nb = @Nb + (SELECT COUNT(*)" & Environment.NewLine &
                           "               FROM dbo.FAC_DEMANDEFACTURATION" & Environment.NewLine &
                           "               WHERE ((CdCompte=@CdCompte) AND (DtCreation<@DtDebValidite)))" & Environment.NewLine &
                           Environment.NewLine &
                           "          END" & Environment.NewLine &
                           "     ELSE" & Environment.NewLine &
                           "          BEGIN" & Environment.NewLine &
                           Environment.NewLine &
                           "               SET @Nb = (SELECT COUNT(*)" & Environment.NewLine &
                           "               FROM dbo.FAC_LOTPAIEMENTS" & Environment.NewLine &
                           "               WHERE ((CdCompte=@CdCompte) AND (DtCreation<@DtDebValidite)) OR ((CdCompte=@CdCompte) AND (DtCreation>@DtFinValidite)))" & Environment.NewLine &
                           Environment.NewLine &
                           "               SET @Nb = @Nb + (SELECT COUNT(*)" & Environment.NewLine &
                           "               FROM dbo.FAC_DEMANDEFACTURATION" & Environment.NewLine &
                           "               WHERE ((CdCompte=@CdCompte) AND (DtCreation<@DtDebValidite)))" & Environment.NewLine &
                           Environment.NewLine &
                           "          END" & Environment.NewLine &
                           Environment.NewLine &
                           "     SELECT @Nb AS NbIncoherent;" & Environment.NewLine &
                           Environment.NewLine &
                           "END")

        ' Adds the number of FAC_DEMANDEFACTURATION rows and FAC_LOTPAIEMENTS rows whose CdCompte
        ' equals @CdCompte and returns the sum as NbUsed. For example, 2 demands plus 3 lots gives
        ' 5. A result of 0 means neither table references the account. Both COUNT(*) values are
        ' non-NULL, so the sum is never NULL.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getUsed_FAC_COMPTES" & Environment.NewLine &
                           "       @CdCompte int" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           Environment.NewLine &
                           "  DECLARE @Nb AS int;" & Environment.NewLine &
                           Environment.NewLine &
                           "  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine &
                           "           FROM dbo.FAC_DEMANDEFACTURATION" & Environment.NewLine &
                           "           WHERE CdCompte=@CdCompte);" & Environment.NewLine &
                           Environment.NewLine &
                           "  SET @Nb=@Nb + (SELECT COUNT(*)" & Environment.NewLine &
                           "           FROM dbo.FAC_LOTPAIEMENTS" & Environment.NewLine &
                           "           WHERE CdCompte=@CdCompte);" & Environment.NewLine &
                           Environment.NewLine &
                           "  SELECT @Nb AS NbUsed;" & Environment.NewLine &
                           Environment.NewLine &
                           "END")

    End Sub


    ''' <summary>
    ''' Passes six procedure scripts for FAC_PREL_AUTO_ECHEANCE, a table whose rows are addressed by
    ''' DtEchange and carry a DtReglement. There is no integer id, so every write and lookup matches
    ''' on DtEchange.
    ''' </summary>
    Private Sub sp_FAC_PREL_AUTO_ECHEANCE()

        ' 'I' inserts a (DtEchange, DtReglement) pair and returns no key. 'U' changes only
        ' DtReglement for rows whose DtEchange equals @DtEchange. 'D' deletes those rows. If
        ' several rows share the same DtEchange, update and delete affect all of them. Any other
        ' @MODE does nothing. An exact datetime match is needed, so a value differing only in its
        ' time part matches no row.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_PREL_AUTO_ECHEANCE" & Environment.NewLine &
                           "       @MODE char(1)," & Environment.NewLine &
                           "       @DtEchange datetime," & Environment.NewLine &
                           "       @DtReglement datetime" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     IF (@MODE='I')" & Environment.NewLine &
                           "            BEGIN" & Environment.NewLine &
                           "            INSERT INTO dbo.FAC_PREL_AUTO_ECHEANCE" & Environment.NewLine &
                           "                   (DtEchange," & Environment.NewLine &
                           "                    DtReglement)" & Environment.NewLine &
                           "            VALUES" & Environment.NewLine &
                           "                   (@DtEchange," & Environment.NewLine &
                           "                    @DtReglement);" & Environment.NewLine &
                           "            END" & Environment.NewLine &
                           Environment.NewLine &
                           "     IF (@MODE='U')" & Environment.NewLine &
                           "            UPDATE dbo.FAC_PREL_AUTO_ECHEANCE" & Environment.NewLine &
                           "            SET DtReglement=@DtReglement" & Environment.NewLine &
                           "            WHERE (DtEchange=@DtEchange);" & Environment.NewLine &
                           Environment.NewLine &
                           "     IF (@MODE='D')" & Environment.NewLine &
                           "            DELETE FROM dbo.FAC_PREL_AUTO_ECHEANCE" & Environment.NewLine &
                           "            WHERE (DtEchange=@DtEchange);" & Environment.NewLine &
                           Environment.NewLine &
                           "END")

        ' Returns the rows whose DtEchange exactly equals @DtEchange, including the time part. The
        ' result is empty if no row matches.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_PREL_AUTO_ECHEANCE" & Environment.NewLine &
                           "       @DtEchange datetime" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "  SELECT * FROM dbo.FAC_PREL_AUTO_ECHEANCE" & Environment.NewLine &
                           "  WHERE (DtEchange=@DtEchange)" & Environment.NewLine &
                           "END")

        ' Returns at most one row: among rows whose DtReglement is on or after @DtRech, the one
        ' with the earliest DtEchange. The filter uses DtReglement but the ordering uses
        ' DtEchange. If no DtReglement reaches @DtRech, the result set is empty.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_PREL_AUTO_ECHEANCE_Next" & Environment.NewLine &
                           "       @DtRech datetime" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "  SELECT TOP(1) * FROM dbo.FAC_PREL_AUTO_ECHEANCE" & Environment.NewLine &
                           "  WHERE (DtReglement>=@DtRech)" & Environment.NewLine &
                           "  ORDER BY DtEchange ASC" & Environment.NewLine &
                           "END")

        ' Lists the whole table ordered by DtEchange ascending, oldest first.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_PREL_AUTO_ECHEANCE_All" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "  SELECT * FROM dbo.FAC_PREL_AUTO_ECHEANCE" & Environment.NewLine &
                           "  ORDER BY DtEchange ASC" & Environment.NewLine &
                           "END")

        ' Returns rows whose DtReglement falls between @DtDeb and @DtFin, sorted by DtEchange.
        ' BETWEEN includes both bounds, so with @DtDeb on day 1 and @DtFin on day 31, a
        ' DtReglement at exactly day 31 midnight matches but one later that day does not. If
        ' @DtDeb is after @DtFin, no row matches.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_PREL_AUTO_ECHEANCE_Periode" & Environment.NewLine &
                           "       @DtDeb datetime," & Environment.NewLine &
                           "       @DtFin datetime" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "  SELECT * FROM dbo.FAC_PREL_AUTO_ECHEANCE" & Environment.NewLine &
                           "  WHERE (DtReglement BETWEEN @DtDeb AND @DtFin)" & Environment.NewLine &
                           "  ORDER BY DtEchange ASC" & Environment.NewLine &
                           "END")

        ' Returns a single count of rows with this exact DtEchange. Callers can treat a result
        ' greater than zero as "exists"; the value can exceed 1 if the table holds duplicates.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getexists_FAC_PREL_AUTO_ECHEANCE" & Environment.NewLine &
                           "       @DtEchange datetime" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     SELECT COUNT(*)" & Environment.NewLine &
                           "     FROM dbo.FAC_PREL_AUTO_ECHEANCE" & Environment.NewLine &
                           "     WHERE (DtEchange=@DtEchange);" & Environment.NewLine &
                           "END")

    End Sub


    ''' <summary>
    ''' Passes eight procedure scripts for FAC_PRESTATIONS: writes, lookups by code or id, listings
    ''' sorted by LibPrestation and filtered by organisme, category or linked account, an existence
    ''' check by code, and a usage counter over four referencing tables.
    ''' </summary>
    Private Sub sp_FAC_PRESTATIONS()

        ' Same @MODE dispatch as the account procedure: 'I' inserts and returns the new
        ' IdPrestation via SCOPE_IDENTITY(); 'U' and 'D' use @IdPrestation as the key. Any other
        ' mode does nothing. Updating with an id that matches no row changes nothing and raises no
        ' error.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_PRESTATIONS" & Environment.NewLine &
                           "       @MODE char(1)," & Environment.NewLine &
                           "       @IdPrestation int OUTPUT," & Environment.NewLine &
                           "       @CodePrestation varchar(10)," & Environment.NewLine &
                           "       @CdOrganisme char(5)," & Environment.NewLine &
                           "       @CdCategorie varchar(5)," & Environment.NewLine &
                           "       @LibPrestation varchar(100)" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     IF (@MODE='I')" & Environment.NewLine &
                           "            BEGIN" & Environment.NewLine &
                           "            INSERT INTO dbo.FAC_PRESTATIONS" & Environment.NewLine &
                           "                   (CodePrestation," & Environment.NewLine &
                           "                    CdOrganisme," & Environment.NewLine &
                           "                    CdCategorie," & Environment.NewLine &
                           "                    LibPrestation)" & Environment.NewLine &
                           "            VALUES" & Environment.NewLine &
                           "                   (@CodePrestation," & Environment.NewLine &
                           "                    @CdOrganisme," & Environment.NewLine &
                           "                    @CdCategorie," & Environment.NewLine &
                           "                    @LibPrestation);" & Environment.NewLine &
                           "            SET @IdPrestation = SCOPE_IDENTITY();" & Environment.NewLine &
                           "            END" & Environment.NewLine &
                           Environment.NewLine &
                           "     IF (@MODE='U')" & Environment.NewLine &
                           "            UPDATE dbo.FAC_PRESTATIONS" & Environment.NewLine &
                           "            SET CodePrestation=@CodePrestation," & Environment.NewLine &
                           "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                           "                CdCategorie=@CdCategorie," & Environment.NewLine &
                           "                LibPrestation=@LibPrestation" & Environment.NewLine &
                           "            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine &
                           Environment.NewLine &
                           "     IF (@MODE='D')" & Environment.NewLine &
                           "            DELETE FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                           "            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine &
                           Environment.NewLine &
                           "END")

        ' Looks up by CodePrestation, the varchar(10) business code, not by the integer id. If
        ' several rows share a code, all of them are returned.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_PRESTATIONS_Code" & Environment.NewLine &
                           "       @CodePrestation varchar(10)" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     SELECT *" & Environment.NewLine &
                           "     FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                           "     WHERE CodePrestation=@CodePrestation" & Environment.NewLine &
                           "END")

        ' Fetches by the integer IdPrestation. This is the value that
        ' FAC_RATT_COMPTES.CdPrestation holds, as the join in the OrganismeCompte listing shows.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_PRESTATIONS_Id" & Environment.NewLine &
                           "       @IdPrestation int" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     SELECT *" & Environment.NewLine &
                           "     FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                           "     WHERE IdPrestation=@IdPrestation" & Environment.NewLine &
                           "END")

        ' Lists every prestation sorted by label (LibPrestation).
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_PRESTATIONS_All" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     SELECT *" & Environment.NewLine &
                           "     FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                           "     ORDER BY LibPrestation ASC" & Environment.NewLine &
                           "END")

        ' Lists the prestations of one organisme, sorted by label. An unknown organisme yields an
        ' empty set.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_PRESTATIONS_Organisme" & Environment.NewLine &
                           "       @CdOrganisme char(5)" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     SELECT *" & Environment.NewLine &
                           "     FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                           "     WHERE CdOrganisme=@CdOrganisme ORDER BY LibPrestation ASC" & Environment.NewLine &
                           "END")

        ' Both the category and the organisme must match, and rows are sorted by label. A NULL
        ' argument makes the equality unknown, so it returns no rows rather than acting as a
        ' wildcard.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_PRESTATIONS_OrganismeCategorie" & Environment.NewLine &
                           "       @CdCategorie varchar(5)," & Environment.NewLine &
                           "       @CdOrganisme char(5)" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     SELECT *" & Environment.NewLine &
                           "     FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                           "     WHERE ((CdCategorie=@CdCategorie) AND (CdOrganisme=@CdOrganisme)) ORDER BY LibPrestation ASC" & Environment.NewLine &
                           "END")

        ' Returns the prestations of an organisme that are attached to account @CdCompte through
        ' FAC_RATT_COMPTES at date @Dt. Here the end date is exclusive (DtFinRatt > @Dt), unlike
        ' the account validity checks above. An attachment from day 10 to day 20 matches @Dt on
        ' day 10 through day 19 but not on day 20. A NULL DtFinRatt means the attachment is still
        ' open. A prestation attached several times in an active window appears once per matching
        ' attachment row.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_PRESTATIONS_OrganismeCompte" & Environment.NewLine &
                           "       @CdCompte int," & Environment.NewLine &
                           "       @Dt datetime," & Environment.NewLine &
                           "       @CdOrganisme char(5)" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     SELECT dbo.FAC_PRESTATIONS.*" & Environment.NewLine &
                           "     FROM dbo.FAC_PRESTATIONS INNER JOIN dbo.FAC_RATT_COMPTES ON dbo.FAC_PRESTATIONS.IdPrestation = dbo.FAC_RATT_COMPTES.CdPrestation" & Environment.NewLine &
                           "     WHERE (((dbo.FAC_RATT_COMPTES.CdCompte=@CdCompte) AND (dbo.FAC_PRESTATIONS.CdOrganisme=@CdOrganisme))" & Environment.NewLine &
                           "        AND ((dbo.FAC_RATT_COMPTES.DtDebRatt<=@Dt) AND ((dbo.FAC_RATT_COMPTES.DtFinRatt>@DT) OR (dbo.FAC_RATT_COMPTES.DtFinRatt is Null)))" & Environment.NewLine &
                           "           )" & Environment.NewLine &
                           "     ORDER BY dbo.FAC_PRESTATIONS.LibPrestation ASC" & Environment.NewLine &
                           "END")

        ' Counts prestations by their business code. Despite the parameter name @CdPrestation, it
        ' is a varchar(10) compared with CodePrestation, not the integer id used by the usage
        ' counter below.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getexists_FAC_PRESTATIONS" & Environment.NewLine &
                           "       @CdPrestation varchar(10)" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     SELECT COUNT(*)" & Environment.NewLine &
                           "     FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                           "     WHERE CodePrestation=@CdPrestation" & Environment.NewLine &
                           "END")

        ' Expects the integer IdPrestation and sums how many rows in FAC_FACTURE, CDE_COMMANDE,
        ' FAC_BORDEREAU and FAC_RATT_COMPTES reference it through their CdPrestation column. For
        ' example, 1 invoice, 0 orders, 2 bordereaux and 1 attachment return NbUsed = 4. A result
        ' of 0 means none of the four tables refers to it, and each COUNT(*) is non-NULL, so the
        ' sum always has a value.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getUsed_FAC_PRESTATIONS" & Environment.NewLine &
                           "       @CdPrestation int" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           Environment.NewLine &
                           "  DECLARE @Nb AS int;" & Environment.NewLine &
                           Environment.NewLine &
                           "  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine &
                           "           FROM dbo.FAC_FACTURE" & Environment.NewLine &
                           "           WHERE CdPrestation=@CdPrestation);" & Environment.NewLine &
                           Environment.NewLine &
                           "  SET @Nb=@Nb + (SELECT COUNT(*)" & Environment.NewLine &
                           "           FROM dbo.CDE_COMMANDE" & Environment.NewLine &
                           "           WHERE CdPrestation=@CdPrestation);" & Environment.NewLine &
                           Environment.NewLine &
                           "  SET @Nb=@Nb + (SELECT COUNT(*)" & Environment.NewLine &
                           "           FROM dbo.FAC_BORDEREAU" & Environment.NewLine &
                           "           WHERE CdPrestation=@CdPrestation);" & Environment.NewLine &
                           Environment.NewLine &
                           "  SET @Nb=@Nb + (SELECT COUNT(*)" & Environment.NewLine &
                           "           FROM dbo.FAC_RATT_COMPTES" & Environment.NewLine &
                           "           WHERE CdPrestation=@CdPrestation);" & Environment.NewLine &
                           Environment.NewLine &
                           "  SELECT @Nb AS NbUsed;" & Environment.NewLine &
                           Environment.NewLine &
                           "END")

    End Sub


    ''' <summary>
    ''' Passes four procedure scripts for FAC_RATT_COMPTES, the table that links an account
    ''' (CdCompte) to a prestation (CdPrestation) over a DtDebRatt–DtFinRatt window. They provide
    ''' writes, a fetch by id, an overlap counter and a listing per account.
    ''' </summary>
    Private Sub sp_FAC_RATT_COMPTES()

        ' Same @MODE dispatch as the other Action_ procedures. 'I' stores the account/prestation
        ' pair and its window and returns IdRattCompte via SCOPE_IDENTITY(). 'U' rewrites all four
        ' columns for @IdRattCompte. 'D' removes that row. Any other mode does nothing.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_RATT_COMPTES" & Environment.NewLine &
                           "       @MODE char(1)," & Environment.NewLine &
                           "       @IdRattCompte int OUTPUT," & Environment.NewLine &
                           "       @CdCompte int," & Environment.NewLine &
                           "       @CdPrestation int," & Environment.NewLine &
                           "       @DtDebRatt datetime," & Environment.NewLine &
                           "       @DtFinRatt datetime" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     IF (@MODE='I')" & Environment.NewLine &
                           "            BEGIN" & Environment.NewLine &
                           "            INSERT INTO dbo.FAC_RATT_COMPTES" & Environment.NewLine &
                           "                   (CdCompte," & Environment.NewLine &
                           "                    CdPrestation," & Environment.NewLine &
                           "                    DtDebRatt," & Environment.NewLine &
                           "                    DtFinRatt)" & Environment.NewLine &
                           "            VALUES" & Environment.NewLine &
                           "                   (@CdCompte," & Environment.NewLine &
                           "                    @CdPrestation," & Environment.NewLine &
                           "                    @DtDebRatt," & Environment.NewLine &
                           "                    @DtFinRatt)" & Environment.NewLine &
                           "            SET @IdRattCompte = SCOPE_IDENTITY();" & Environment.NewLine &
                           "            END" & Environment.NewLine &
                           Environment.NewLine &
                           "     IF (@MODE='U')" & Environment.NewLine &
                           "            UPDATE dbo.FAC_RATT_COMPTES" & Environment.NewLine &
                           "            SET CdCompte=@CdCompte," & Environment.NewLine &
                           "                CdPrestation=@CdPrestation," & Environment.NewLine &
                           "                DtDebRatt=@DtDebRatt," & Environment.NewLine &
                           "                DtFinRatt=@DtFinRatt" & Environment.NewLine &
                           "            WHERE IdRattCompte=@IdRattCompte;" & Environment.NewLine &
                           Environment.NewLine &
                           "     IF (@MODE='D')" & Environment.NewLine &
                           "            DELETE FROM dbo.FAC_RATT_COMPTES" & Environment.NewLine &
                           "            WHERE IdRattCompte = @IdRattCompte;" & Environment.NewLine &
                           Environment.NewLine &
                           "END")

        ' Fetches one attachment by IdRattCompte. It returns an empty set when the id is unknown.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_RATT_COMPTES" & Environment.NewLine &
                           "       @IdRattCompte int" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     SELECT *" & Environment.NewLine &
                           "     FROM dbo.FAC_RATT_COMPTES" & Environment.NewLine &
                           "     WHERE IdRattCompte=@IdRattCompte" & Environment.NewLine &
                           "END")

        ' Counts other attachments of the same account whose window overlaps the given one, using
        ' the same rules as the account overlap counter but keyed only on CdCompte. Attachments to
        ' different prestations therefore still count against each other. With a closed window of
        ' day 10 to day 20, a row from day 20 to day 30 counts because both bounds are inclusive;
        ' a row from day 21 to day 30 does not. An open row starting on day 15 counts. As with the
        ' account version, @IdRattCompte must not be NULL or the count is 0.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getchevauchement_FAC_RATT_COMPTES" & Environment.NewLine &
                           "       @IdRattCompte int," & Environment.NewLine &
                           "       @DtDebRatt datetime," & Environment.NewLine &
                           "       @DtFinRatt datetime," & Environment.NewLine &
                           "       @CdCompte int" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     IF (@DtFinRatt is Null)" & Environment.NewLine &
                           "          BEGIN" & Environment.NewLine &
                           "               SELECT COUNT(*)" & Environment.NewLine &
                           "               FROM dbo.FAC_RATT_COMPTES" & Environment.NewLine &
                           "               WHERE ((IdRattCompte<>@IdRattCompte) AND (CdCompte=@CdCompte) AND (DtDebRatt>=@DtDebRatt)) OR ((IdRattCompte<>@IdRattCompte) AND (CdCompte=@CdCompte) AND (DtFinRatt>=@DtDebRatt)) OR ((IdRattCompte<>@IdRattCompte) AND (CdCompte=@CdCompte) AND (DtFinRatt Is Null))" & Environment.NewLine &
                           "          END" & Environment.NewLine &
                           "     ELSE" & Environment.NewLine &
                           "          BEGIN" & Environment.NewLine &
                           "               SELECT COUNT(*)" & Environment.NewLine &
                           "               FROM dbo.FAC_RATT_COMPTES" & Environment.NewLine &
                           "               WHERE ((IdRattCompte<>@IdRattCompte) AND (CdCompte=@CdCompte) AND (DtDebRatt<=@DtFinRatt) AND (DtFinRatt>=@DtDebRatt)) OR ((IdRattCompte<>@IdRattCompte) AND (CdCompte=@CdCompte) AND (DtDebRatt<=@DtFinRatt) AND (DtFinRatt is null))" & Environment.NewLine &
                           "          END" & Environment.NewLine &
                           "END")

        ' Lists every attachment of one account, whatever its dates. There is no ORDER BY, so row
        ' order is not guaranteed.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_RATT_COMPTES" & Environment.NewLine &
                           "       @CdCompte int" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           "     SELECT *" & Environment.NewLine &
                           "     FROM dbo.FAC_RATT_COMPTES" & Environment.NewLine &
                           "     WHERE CdCompte=@CdCompte" & Environment.NewLine &
                           "END")

    End Sub

#End Region

End Class
End Namespace
