' Builds the T-SQL text of stored procedures for the article reference, article tariff,
' organisation and miscellaneous reference tables, and passes each definition to the inherited
' EnqueueWithInfo. Each of the four private subs groups the procedures of one table. Action_
' procedures insert, update or delete depending on a one-character @MODE. sp_get procedures return
' one row by key, sp_getcol procedures return filtered sets, and the getexists, getused,
' getchevauchement and getIncoherent procedures return a single COUNT(*) that callers can test
' before writing. Each string holds exactly one CREATE PROCEDURE, because T-SQL requires that
' statement to be alone in its batch.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
Partial Friend NotInheritable Class Version0000To0001Updater
    Inherits BaseSqlServerUpdater

#Region "Private Methods"
    ''' <summary>
    ''' Passes seven procedures over dbo.FAC_REFERENCE_ARTICLES to EnqueueWithInfo. In every keyed
    ''' statement here, a row is identified by the three columns IdReference, CdCategorie and
    ''' CdOrganisme together. The last procedure counts rows in dbo.FAC_TARIF_ARTICLE, so it links
    ''' this table to the tariff procedures built in sp_FAC_TARIF_ARTICLE.
    ''' </summary>
    Private Sub sp_FAC_REFERENCE_ARTICLE()
        ' @MODE selects the action: 'I' inserts, 'U' updates and 'D' deletes. Any other value
        ' falls through all three IF tests and changes nothing. In 'U' the WHERE clause matches on
        ' the three key columns, so assigning them to the same parameters leaves them unchanged,
        ' and only LibReference and RefFournisseur really change. An IF without BEGIN covers only
        ' the next statement, which here is the single UPDATE or DELETE. Strings longer than a
        ' varchar parameter's size are cut to that size when passed.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_REFERENCE_ARTICLES" & Environment.NewLine _
                                 & "       @MODE char(1)," & Environment.NewLine _
                                 & "       @IdReference varchar(10)," & Environment.NewLine _
                                 & "       @CdCategorie varchar(5)," & Environment.NewLine _
                                 & "       @CdOrganisme char(5)," & Environment.NewLine _
                                 & "       @LibReference varchar(50)," & Environment.NewLine _
                                 & "       @RefFournisseur varchar(20)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     IF (@MODE='I')" & Environment.NewLine _
                                 & "            BEGIN" & Environment.NewLine _
                                 & "            INSERT INTO dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine _
                                 & "                   (IdReference," & Environment.NewLine _
                                 & "                    CdCategorie," & Environment.NewLine _
                                 & "                    CdOrganisme," & Environment.NewLine _
                                 & "                    LibReference," & Environment.NewLine _
                                 & "                    RefFournisseur)" & Environment.NewLine _
                                 & "            VALUES" & Environment.NewLine _
                                 & "                   (@IdReference," & Environment.NewLine _
                                 & "                    @CdCategorie," & Environment.NewLine _
                                 & "                    @CdOrganisme," & Environment.NewLine _
                                 & "                    @LibReference," & Environment.NewLine _
                                 & "                    @RefFournisseur);" & Environment.NewLine _
                                 & "            END" & Environment.NewLine _
                                 & Environment.NewLine _
                                 & "     IF (@MODE='U')" & Environment.NewLine _
                                 & "            UPDATE dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine _
                                 & "            SET IdReference=@IdReference," & Environment.NewLine _
                                 & "                CdCategorie=@CdCategorie," & Environment.NewLine _
                                 & "                CdOrganisme=@CdOrganisme," & Environment.NewLine _
                                 & "                LibReference=@LibReference," & Environment.NewLine _
                                 & "                RefFournisseur=@RefFournisseur" & Environment.NewLine _
                                 & "            WHERE (IdReference=@IdReference) AND (CdCategorie=@CdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine _
                                 & Environment.NewLine _
                                 & "     IF (@MODE='D')" & Environment.NewLine _
                                 & "            DELETE FROM dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine _
                                 & "            WHERE (IdReference=@IdReference) AND (CdCategorie=@CdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine _
                                 & Environment.NewLine _
                                 & "END")
        ' Returns at most the rows matching all three key parts. Its parameter order is
        ' IdReference, CdCategorie, CdOrganisme, while sp_getexists takes CdOrganisme first, so
        ' callers that bind parameters by position must follow each procedure's own order.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_REFERENCE_ARTICLES" & Environment.NewLine _
                                 & "       @IdReference varchar(10)," & Environment.NewLine _
                                 & "       @CdCategorie varchar(5)," & Environment.NewLine _
                                 & "       @CdOrganisme char(5)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT *" & Environment.NewLine _
                                 & "     FROM dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine _
                                 & "     WHERE ((IdReference=@IdReference) and (CdCategorie=@CdCategorie) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine _
                                 & "END")
        ' Returns every reference row sorted by LibReference, with no filter. An empty table gives
        ' an empty result set rather than an error.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_REFERENCE_ARTICLES_All" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT *" & Environment.NewLine _
                                 & "     FROM dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine _
                                 & "     ORDER BY LibReference ASC" & Environment.NewLine _
                                 & "END")
        ' Filters on organisation alone. Because CdOrganisme is char(5), trailing spaces are
        ' ignored in the comparison, so 'AB' matches a stored 'AB   '.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_REFERENCE_ARTICLES_Organisme" & Environment.NewLine _
                                 & "       @CdOrganisme char(5)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT *" & Environment.NewLine _
                                 & "     FROM dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine _
                                 & "     WHERE CdOrganisme=@CdOrganisme ORDER BY LibReference ASC" & Environment.NewLine _
                                 & "END")
        ' Narrows the organisation list to one category, keeping the same LibReference ordering as
        ' the unfiltered lists so screens built on either list sort alike.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_REFERENCE_ARTICLES_OrganismeCategorie" & Environment.NewLine _
                                 & "       @CdCategorie varchar(5)," & Environment.NewLine _
                                 & "       @CdOrganisme char(5)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT *" & Environment.NewLine _
                                 & "     FROM dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine _
                                 & "     WHERE ((CdCategorie=@CdCategorie) AND (CdOrganisme=@CdOrganisme)) ORDER BY LibReference ASC" & Environment.NewLine _
                                 & "END")
        ' Returns COUNT(*) on the full three-part key, so the result is 0 when the reference is
        ' free and 1 or more when it already exists. Callers can test this before an 'I' call to
        ' Action_FAC_REFERENCE_ARTICLES. Parameters are declared organisation first, then
        ' category, then reference.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getexists_FAC_REFERENCE_ARTICLES" & Environment.NewLine _
                                 & "       @CdOrganisme char(5)," & Environment.NewLine _
                                 & "       @CdCategorie varchar(5)," & Environment.NewLine _
                                 & "       @IdReference varchar(10)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT COUNT(*)" & Environment.NewLine _
                                 & "     FROM dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine _
                                 & "     WHERE ((CdOrganisme=@CdOrganisme) AND (CdCategorie=@CdCategorie) AND (IdReference=@IdReference))" & Environment.NewLine _
                                 & "END")
        ' Counts tariff rows in dbo.FAC_TARIF_ARTICLE that point at this reference through
        ' CdOrganisme, CdCategorie and CdReference. A nonzero count means tariffs depend on the
        ' reference, which a caller can check before a 'D' delete. Note the parameter is named
        ' @CdReference here, not @IdReference.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getused_FAC_REFERENCE_ARTICLES" & Environment.NewLine _
                                 & "       @CdOrganisme char(5)," & Environment.NewLine _
                                 & "       @CdCategorie varchar(5)," & Environment.NewLine _
                                 & "       @CdReference varchar(10)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT COUNT(*)" & Environment.NewLine _
                                 & "     FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "     WHERE ((CdOrganisme=@CdOrganisme) AND (CdCategorie=@CdCategorie) AND (CdReference=@CdReference))" & Environment.NewLine _
                                 & "END")
    End Sub
    ''' <summary>
    ''' Passes fourteen procedures over dbo.FAC_TARIF_ARTICLE to EnqueueWithInfo. A tariff row is
    ''' keyed by the integer IdTarifArticle and belongs to one organisation, category and reference,
    ''' with a validity range from DtDebValidite to DtFinValidite. A NULL end means the range is
    ''' open. Several procedures here test that range against a date or against other rows.
    ''' </summary>
    Private Sub sp_FAC_TARIF_ARTICLE()
        ' IdTarifArticle is not in the INSERT column list, so it receives its value from the
        ' table. SCOPE_IDENTITY then copies that value into the OUTPUT parameter, returning the
        ' new id to the caller in the same call. For 'U' and 'D' the same parameter is read as
        ' input to pick the row. MontantUnitHT is money and TauxTVA is real, so the rate is stored
        ' as an approximate floating value.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "       @MODE char(1)," & Environment.NewLine _
                                 & "       @IdTarifArticle int OUTPUT," & Environment.NewLine _
                                 & "       @CdOrganisme char(5)," & Environment.NewLine _
                                 & "       @Libelle varchar(50)," & Environment.NewLine _
                                 & "       @MontantUnitHT money," & Environment.NewLine _
                                 & "       @TauxTVA real," & Environment.NewLine _
                                 & "       @DtDebValidite datetime," & Environment.NewLine _
                                 & "       @DtFinValidite datetime," & Environment.NewLine _
                                 & "       @CdCategorie varchar(5)," & Environment.NewLine _
                                 & "       @CdReference varchar(10)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     IF (@MODE='I')" & Environment.NewLine _
                                 & "            BEGIN" & Environment.NewLine _
                                 & "            INSERT INTO dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "                   (CdOrganisme," & Environment.NewLine _
                                 & "                    Libelle," & Environment.NewLine _
                                 & "                    MontantUnitHT," & Environment.NewLine _
                                 & "                    TauxTVA," & Environment.NewLine _
                                 & "                    DtDebValidite," & Environment.NewLine _
                                 & "                    DtFinValidite," & Environment.NewLine _
                                 & "                    CdCategorie," & Environment.NewLine _
                                 & "                    CdReference)" & Environment.NewLine _
                                 & "            VALUES" & Environment.NewLine _
                                 & "                   (@CdOrganisme," & Environment.NewLine _
                                 & "                    @Libelle," & Environment.NewLine _
                                 & "                    @MontantUnitHT," & Environment.NewLine _
                                 & "                    @TauxTVA," & Environment.NewLine _
                                 & "                    @DtDebValidite," & Environment.NewLine _
                                 & "                    @DtFinValidite," & Environment.NewLine _
                                 & "                    @CdCategorie," & Environment.NewLine _
                                 & "                    @CdReference);" & Environment.NewLine _
                                 & "            SET @IdTarifArticle = SCOPE_IDENTITY();" & Environment.NewLine _
                                 & "            END" & Environment.NewLine _
                                 & Environment.NewLine _
                                 & "     IF (@MODE='U')" & Environment.NewLine _
                                 & "            UPDATE dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine _
                                 & "                Libelle=@Libelle," & Environment.NewLine _
                                 & "                MontantUnitHT=@MontantUnitHT," & Environment.NewLine _
                                 & "                TauxTVA=@TauxTVA," & Environment.NewLine _
                                 & "                DtDebValidite=@DtDebValidite," & Environment.NewLine _
                                 & "                DtFinValidite=@DtFinValidite," & Environment.NewLine _
                                 & "                CdCategorie=@CdCategorie," & Environment.NewLine _
                                 & "                CdReference=@CdReference" & Environment.NewLine _
                                 & "            WHERE IdTarifArticle=@IdTarifArticle;" & Environment.NewLine _
                                 & Environment.NewLine _
                                 & "     IF (@MODE='D')" & Environment.NewLine _
                                 & "            DELETE FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "            WHERE IdTarifArticle = @IdTarifArticle;" & Environment.NewLine _
                                 & Environment.NewLine _
                                 & "END")
        ' Single-row lookup on IdTarifArticle. It returns an empty set when no row has that id.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "       @IdTarifArticle int" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT *" & Environment.NewLine _
                                 & "     FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "     WHERE IdTarifArticle=@IdTarifArticle" & Environment.NewLine _
                                 & "END")
        ' Returns tariffs active at @Dt for one category, reference and organisation. The active
        ' test is DtDebValidite <= @Dt, plus either no end date or DtFinValidite >= @Dt, so both
        ' ends are inclusive. For example, a tariff valid from day 10 to day 20 matches @Dt of day
        ' 10, 15 or 20 but not day 21. The comparison uses the full datetime, time of day
        ' included.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_TARIF_ARTICLE_ActifCategorieReferenceOrganisme" & Environment.NewLine _
                                 & "       @Dt datetime," & Environment.NewLine _
                                 & "       @CdCategorie varchar(5)," & Environment.NewLine _
                                 & "       @CdReference varchar(10)," & Environment.NewLine _
                                 & "       @CdOrganisme char(5)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT *" & Environment.NewLine _
                                 & "     FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "     WHERE ((((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt))) AND CdCategorie=@CdCategorie AND CdReference=@CdReference AND CdOrganisme=@CdOrganisme)" & Environment.NewLine _
                                 & "END")
        ' Counts other tariffs of the same organisation, category and reference whose range
        ' overlaps the proposed one. The row being edited is excluded by IdTarifArticle <>
        ' @IdTarifArticle. If @IdTarifArticle is NULL, that comparison is unknown in every branch,
        ' so the count is 0. Each OR branch repeats the identity filters, so every condition
        ' applies within its own branch.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getchevauchement_FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "       @IdTarifArticle int," & Environment.NewLine _
                                 & "       @DtDebValidite datetime," & Environment.NewLine _
                                 & "       @DtFinValidite datetime," & Environment.NewLine _
                                 & "       @CdOrganisme char(5)," & Environment.NewLine _
                                 & "       @CdCategorie varchar(5)," & Environment.NewLine _
                                 & "       @CdReference varchar(10)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     IF (@DtFinValidite is Null)" & Environment.NewLine _
                                 & "          BEGIN" & Environment.NewLine _
                                 & "               SELECT COUNT(*)" & Environment.NewLine _
                                 & "               FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "               WHERE ((IdTarifArticle<>@IdTarifArticle) AND (CdCategorie=@CdCategorie) AND (CdReference=@CdReference) AND (CdOrganisme=@CdOrganisme) AND (DtDebValidite>=@DtDebValidite)) OR ((IdTarifArticle<>@IdTarifArticle) AND (CdCategorie=@CdCategorie) AND (CdReference=@CdReference) AND (CdOrganisme=@CdOrganisme) AND (DtFinValidite>=@DtDebValidite)) OR ((IdTarifArticle<>@IdTarifArticle) AND (CdCategorie=@CdCategorie) AND (CdReference=@CdReference) AND (CdOrganisme=@CdOrganisme) AND (DtFinValidite Is Null))" & Environment.NewLine _
                                 & "          END" & Environment.NewLine _
                                 & "     ELSE" & Environment.NewLine _
                                 & "          BEGIN" & Environment.NewLine _
                                 & "               SELECT COUNT(*)" & Environment.NewLine _
                                 & "               FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "               WHERE ((IdTarifArticle<>@IdTarifArticle) AND (CdCategorie=@CdCategorie) AND (CdReference=@CdReference) AND (CdOrganisme=@CdOrganisme) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite>=@DtDebValidite)) OR ((IdTarifArticle<>@IdTarifArticle) AND (CdCategorie=@CdCategorie) AND (CdReference=@CdReference) AND (CdOrganisme=@CdOrganisme) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite is null))" & Environment.NewLine _
                                 & "          END" & Environment.NewLine _
                                 & "END")
        ' Returns every tariff active at @Dt across all organisations, categories and references,
        ' using the same inclusive range test as the other Actif procedures. Rows come back in no
        ' guaranteed order because there is no ORDER BY.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TARIF_ARTICLE_Actif" & Environment.NewLine _
                                 & "       @Dt datetime" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT *" & Environment.NewLine _
                                 & "     FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "     WHERE (((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt)))" & Environment.NewLine _
                                 & "END")
        ' Same active-at-@Dt test as sp_getcol_FAC_TARIF_ARTICLE_Actif, restricted to one
        ' category. The AND at the end binds to the whole parenthesised date test.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TARIF_ARTICLE_ActifCategorie" & Environment.NewLine _
                                 & "       @Dt datetime," & Environment.NewLine _
                                 & "       @CdCategorie varchar(5)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT *" & Environment.NewLine _
                                 & "     FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "     WHERE ((((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt))) AND CdCategorie=@CdCategorie)" & Environment.NewLine _
                                 & "END")
        ' Active-at-@Dt filter on category and reference without an organisation filter, so the
        ' result can hold one row per organisation for the same reference.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TARIF_ARTICLE_ActifCategorieReference" & Environment.NewLine _
                                 & "       @Dt datetime," & Environment.NewLine _
                                 & "       @CdCategorie varchar(5)," & Environment.NewLine _
                                 & "       @CdReference varchar(10)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT *" & Environment.NewLine _
                                 & "     FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "     WHERE ((((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt))) AND CdCategorie=@CdCategorie AND CdReference=@CdReference)" & Environment.NewLine _
                                 & "END")
        ' Active-at-@Dt filter on organisation only, covering all of that organisation's
        ' categories and references.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TARIF_ARTICLE_ActifOrganisme" & Environment.NewLine _
                                 & "       @Dt datetime," & Environment.NewLine _
                                 & "       @CdOrganisme char(5)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT *" & Environment.NewLine _
                                 & "     FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "     WHERE ((((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt))) AND CdOrganisme=@CdOrganisme)" & Environment.NewLine _
                                 & "END")
        ' Returns the whole tariff table unfiltered and unordered, including expired and future
        ' ranges.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TARIF_ARTICLE_All" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT *" & Environment.NewLine _
                                 & "     FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "END")
        ' Filters on category and organisation with no date test, so past, current and future
        ' tariffs are all returned.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TARIF_ARTICLE_CategorieOrganisme" & Environment.NewLine _
                                 & "       @CdCategorie varchar(5)," & Environment.NewLine _
                                 & "       @CdOrganisme char(5)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT *" & Environment.NewLine _
                                 & "     FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "     WHERE CdCategorie=@CdCategorie AND CdOrganisme=@CdOrganisme" & Environment.NewLine _
                                 & "END")
        ' Returns the full price history of one reference for one organisation, ordered by
        ' DtDebValidite. It is the only tariff list here with an ORDER BY, so consecutive rows
        ' give the sequence of validity ranges.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_TARIF_ARTICLE_CategorieOrganismeReference" & Environment.NewLine _
                                 & "       @CdCategorie varchar(5)," & Environment.NewLine _
                                 & "       @CdReference varchar(10)," & Environment.NewLine _
                                 & "       @CdOrganisme char(5)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT *" & Environment.NewLine _
                                 & "     FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "     WHERE CdCategorie=@CdCategorie AND CdOrganisme=@CdOrganisme AND CdReference=@CdReference" & Environment.NewLine _
                                 & "     ORDER BY DtDebValidite ASC" & Environment.NewLine _
                                 & "END")
        ' Counts invoice lines in dbo.FAC_ARTICLE that use tariff @CdTarifArticle and whose joined
        ' DtCreation lies outside a proposed validity range, so a caller can check before changing
        ' a tariff's dates. Both tests are strict, so a date equal to a bound is inside. For
        ' example, with range day 10 to day 20, lines dated day 9 or day 21 are counted, while
        ' lines dated day 10 or day 20 are not. With a NULL end only the start is checked. The
        ' INNER JOIN drops lines without a matching FAC_FACTURE row.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getIncoherentDtFact_FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "       @CdTarifArticle int," & Environment.NewLine _
                                 & "       @DtDebValidite datetime," & Environment.NewLine _
                                 & "       @DtFinValidite datetime" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     IF (@DtFinValidite is Null)" & Environment.NewLine _
                                 & "          BEGIN" & Environment.NewLine _
                                 & "               SELECT COUNT(*)" & Environment.NewLine _
                                 & "               FROM dbo.FAC_ARTICLE INNER JOIN dbo.FAC_FACTURE ON dbo.FAC_ARTICLE.CdFacture = dbo.FAC_FACTURE.IdFacture" & Environment.NewLine _
                                 & "               WHERE ((CdTarifArticle=@CdTarifArticle) AND (DtCreation<@DtDebValidite))" & Environment.NewLine _
                                 & "          END" & Environment.NewLine _
                                 & "     ELSE" & Environment.NewLine _
                                 & "          BEGIN" & Environment.NewLine _
                                 & "               SELECT COUNT(*)" & Environment.NewLine _
                                 & "               FROM dbo.FAC_ARTICLE INNER JOIN dbo.FAC_FACTURE ON dbo.FAC_ARTICLE.CdFacture = dbo.FAC_FACTURE.IdFacture" & Environment.NewLine _
                                 & "               WHERE ((CdTarifArticle=@CdTarifArticle) AND (DtCreation<@DtDebValidite)) OR ((CdTarifArticle=@CdTarifArticle) AND (DtCreation>@DtFinValidite))" & Environment.NewLine _
                                 & "          END" & Environment.NewLine _
                                 & "END")
        ' Counts invoice lines in dbo.FAC_ARTICLE that point at this tariff. A nonzero result
        ' means the tariff is in use, which a caller can test before an Action_FAC_TARIF_ARTICLE
        ' 'D' call.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getused_FAC_TARIF_ARTICLE" & Environment.NewLine _
                                 & "       @CdTarifArticle int" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "     SELECT COUNT(*)" & Environment.NewLine _
                                 & "     FROM dbo.FAC_ARTICLE" & Environment.NewLine _
                                 & "     WHERE CdTarifArticle=@CdTarifArticle" & Environment.NewLine _
                                 & "END")
    End Sub
    ''' <summary>
    ''' Passes four procedures over dbo.REF_ORGANISME to EnqueueWithInfo. An organisation is keyed
    ''' by the char(5) IdOrganisme, which is the same value other tables here store in CdOrganisme.
    ''' EstExterne is a bit that splits organisations into two groups that can be listed separately.
    ''' </summary>
    Private Sub sp_REF_ORGANISME()
        ' Follows the same @MODE convention as the other Action_ procedures: 'I', 'U' or 'D', and
        ' anything else does nothing. Unlike the reference procedure, 'U' leaves IdOrganisme out
        ' of the SET list, so an organisation's code cannot be changed through this procedure;
        ' only the labels and EstExterne change.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.Action_REF_ORGANISME" & Environment.NewLine _
                                 & "       @MODE char(1)," & Environment.NewLine _
                                 & "       @IdOrganisme char(5)," & Environment.NewLine _
                                 & "       @LibelleCourt varchar(10)," & Environment.NewLine _
                                 & "       @LibelleLong varchar(100)," & Environment.NewLine _
                                 & "       @EstExterne bit" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & Environment.NewLine _
                                 & "     IF (@MODE='I')" & Environment.NewLine _
                                 & "     BEGIN" & Environment.NewLine _
                                 & "            INSERT INTO dbo.REF_ORGANISME" & Environment.NewLine _
                                 & "                   (IdOrganisme," & Environment.NewLine _
                                 & "                    LibelleCourt," & Environment.NewLine _
                                 & "                    LibelleLong," & Environment.NewLine _
                                 & "                    EstExterne)" & Environment.NewLine _
                                 & "            VALUES" & Environment.NewLine _
                                 & "                   (@IdOrganisme," & Environment.NewLine _
                                 & "                    @LibelleCourt," & Environment.NewLine _
                                 & "                    @LibelleLong," & Environment.NewLine _
                                 & "                    @EstExterne);" & Environment.NewLine _
                                 & "     END" & Environment.NewLine _
                                 & Environment.NewLine _
                                 & "     IF (@MODE='U')" & Environment.NewLine _
                                 & "            UPDATE dbo.REF_ORGANISME" & Environment.NewLine _
                                 & "            SET LibelleCourt=@LibelleCourt," & Environment.NewLine _
                                 & "                LibelleLong=@LibelleLong," & Environment.NewLine _
                                 & "                EstExterne=@EstExterne" & Environment.NewLine _
                                 & "            WHERE IDOrganisme=@IDOrganisme;" & Environment.NewLine _
                                 & Environment.NewLine _
                                 & "     IF (@MODE='D')" & Environment.NewLine _
                                 & "            DELETE FROM dbo.REF_ORGANISME" & Environment.NewLine _
                                 & "            WHERE IdOrganisme = @IdOrganisme;" & Environment.NewLine _
                                 & Environment.NewLine _
                                 & "END")
        ' Returns the organisation with the given code, or an empty set when none matches.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_REF_ORGANISME" & Environment.NewLine _
                                 & "       @IdOrganisme char(5)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "  SELECT *" & Environment.NewLine _
                                 & "  FROM dbo.REF_ORGANISME" & Environment.NewLine _
                                 & "  WHERE IdOrganisme=@IdOrganisme" & Environment.NewLine _
                                 & "END")
        ' Lists all organisations sorted by their code, regardless of EstExterne.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_REF_ORGANISME_All" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "  SELECT *" & Environment.NewLine _
                                 & "  FROM dbo.REF_ORGANISME" & Environment.NewLine _
                                 & "  ORDER BY IdOrganisme ASC" & Environment.NewLine _
                                 & "END")
        ' Lists organisations whose EstExterne equals the given bit, sorted by code. A NULL
        ' @EstExterne makes the equality unknown for every row, so the result is empty.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_REF_ORGANISME_WithExterne" & Environment.NewLine _
                                 & "       @EstExterne bit" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "  SELECT *" & Environment.NewLine _
                                 & "  FROM dbo.REF_ORGANISME" & Environment.NewLine _
                                 & "  WHERE EstExterne=@EstExterne ORDER BY IdOrganisme ASC" & Environment.NewLine _
                                 & "END")
    End Sub
    ''' <summary>
    ''' Passes two read-only procedures over dbo.REF_DIVERS to EnqueueWithInfo. No Action_ procedure
    ''' is built for this table here. Rows are grouped by the char(6) CodeRef and identified within
    ''' a group by ValRef.
    ''' </summary>
    Private Sub sp_REF_DIVERS()
        ' Looks up one value by the pair CodeRef and ValRef. The char(6) comparison ignores
        ' trailing spaces, so a shorter code matches its padded stored form.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_REF_DIVERS" & Environment.NewLine _
                                 & "       @CodeRef char(6)," & Environment.NewLine _
                                 & "       @ValRef varchar(4)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "  SELECT *" & Environment.NewLine _
                                 & "  FROM dbo.REF_DIVERS" & Environment.NewLine _
                                 & "  WHERE ((CodeRef=@CodeRef) AND (ValRef=@ValRef))" & Environment.NewLine _
                                 & "END")
        ' Returns all values of one CodeRef group ordered by the Ordre column, so list order comes
        ' from the stored data rather than from the codes.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_REF_DIVERS" & Environment.NewLine _
                                 & "       @CodeRef char(6)" & Environment.NewLine _
                                 & "AS" & Environment.NewLine _
                                 & "BEGIN" & Environment.NewLine _
                                 & "  SELECT *" & Environment.NewLine _
                                 & "  FROM dbo.REF_DIVERS" & Environment.NewLine _
                                 & "  WHERE CodeRef=@CodeRef ORDER BY Ordre ASC" & Environment.NewLine _
                                 & "END")
    End Sub
#End Region

End Class
End Namespace
