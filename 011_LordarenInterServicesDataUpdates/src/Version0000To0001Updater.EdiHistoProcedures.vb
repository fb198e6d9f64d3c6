' Builds the text of SQL Server stored procedures for four tables: FAC_EDI_HISTO,
' FAC_EDI_HISTO_SUIVI, FAC_ADH_PREL_AUTO and FAC_ARTICLE. Each procedure's text is passed as one
' string to EnqueueWithInfo, because CREATE PROCEDURE must open its own batch. Each private Sub
' handles one table and calls no other, so the caller decides the order of the Subs. Most tables
' get an Action_ procedure that inserts, updates or deletes according to a one-character @MODE,
' followed by reading procedures that fetch by key, fetch sets, count or take a maximum. SQL
' Server resolves table names when a procedure runs, so these tables must exist before the
' procedures are executed, but not necessarily before they are created.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
	Partial Friend NotInheritable Class Version0000To0001Updater
		Inherits BaseSqlServerUpdater

#Region "Privates - From D_2_D"
		''' <summary>
		''' Emits five procedures over FAC_EDI_HISTO, starting with the write procedure and then
		''' four readers. None of them refers to another, so their order only sets the sequence in
		''' which the strings reach EnqueueWithInfo.
		''' </summary>
		Private Sub sp_FAC_EDI_HISTO()
			' For @MODE 'I' the procedure inserts the nine data columns and returns
			' SCOPE_IDENTITY() through @IdEditHisto. For 'U' it overwrites all nine columns of the
			' row with that IdEditHisto, so a caller must pass current values for fields it does
			' not mean to change, and a null argument stores null. For 'D' it deletes by
			' IdEditHisto. The three IF blocks are independent, and @MODE holds one value, so at
			' most one block runs. Any other mode, null included, matches no test, and the
			' procedure then changes nothing and raises no error.
			EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_EDI_HISTO" & Environment.NewLine &
						"       @MODE char(1)," & Environment.NewLine &
						"       @IdEditHisto int OUTPUT," & Environment.NewLine &
						"       @TypeTiers int," & Environment.NewLine &
						"       @CpTiers char(2)," & Environment.NewLine &
						"       @NumTiers char(8)," & Environment.NewLine &
						"       @CdEdition int," & Environment.NewLine &
						"       @CdAnnee char(2)," & Environment.NewLine &
						"       @TypeEdition tinyint," & Environment.NewLine &
						"       @ExtLinkID int," & Environment.NewLine &
						"       @ExtLinkType tinyint," & Environment.NewLine &
						"       @CdOrganisme char(5)" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						"     IF (@MODE='I')" & Environment.NewLine &
						"            BEGIN" & Environment.NewLine &
						"            INSERT INTO dbo.FAC_EDI_HISTO" & Environment.NewLine &
						"                   (TypeTiers," & Environment.NewLine &
						"                    CpTiers," & Environment.NewLine &
						"                    NumTiers," & Environment.NewLine &
						"                    CdEdition," & Environment.NewLine &
						"                    CdAnnee," & Environment.NewLine &
						"                    TypeEdition," & Environment.NewLine &
						"                    ExtLinkID," & Environment.NewLine &
						"                    ExtLinkType," & Environment.NewLine &
						"                    CdOrganisme)" & Environment.NewLine &
						"            VALUES" & Environment.NewLine &
						"                   (@TypeTiers," & Environment.NewLine &
						"                    @CpTiers," & Environment.NewLine &
						"                    @NumTiers," & Environment.NewLine &
						"                    @CdEdition," & Environment.NewLine &
						"                    @CdAnnee," & Environment.NewLine &
						"                    @TypeEdition," & Environment.NewLine &
						"                    @ExtLinkID," & Environment.NewLine &
						"                    @ExtLinkType," & Environment.NewLine &
						"                    @CdOrganisme);" & Environment.NewLine &
						"            SET @IdEditHisto = SCOPE_IDENTITY();" & Environment.NewLine &
						"            END" & Environment.NewLine &
						Environment.NewLine &
						"     IF (@MODE='U')" & Environment.NewLine &
						"            UPDATE dbo.FAC_EDI_HISTO" & Environment.NewLine &
						"            SET TypeTiers=@TypeTiers," & Environment.NewLine &
						"                CpTiers=@CpTiers," & Environment.NewLine &
						"                NumTiers=@NumTiers," & Environment.NewLine &
						"                CdEdition=@CdEdition," & Environment.NewLine &
						"                CdAnnee=@CdAnnee," & Environment.NewLine &
						"                TypeEdition=@TypeEdition," & Environment.NewLine &
						"                ExtLinkID=@ExtLinkID," & Environment.NewLine &
						"                ExtLinkType=@ExtLinkType," & Environment.NewLine &
						"                CdOrganisme=@CdOrganisme" & Environment.NewLine &
						"            WHERE IdEditHisto=@IdEditHisto;" & Environment.NewLine &
						Environment.NewLine &
						"     IF (@MODE='D')" & Environment.NewLine &
						"            DELETE FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
						"            WHERE IdEditHisto = @IdEditHisto;" & Environment.NewLine &
						Environment.NewLine &
						"END")
			' Returns every column of the row with the given IdEditHisto. An unknown id gives an
			' empty result set, not an error.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_EDI_HISTO_Id" & Environment.NewLine &
						"       @IdEditHisto int" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						"  SELECT *" & Environment.NewLine &
						"  FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
						"  WHERE IdEditHisto=@IdEditHisto" & Environment.NewLine &
						"END")
			' Both ExtLinkID and ExtLinkType must match. The query text is the same as
			' sp_getcol_FAC_EDI_HISTO_ExtLink below, so this procedure also returns every matching
			' row, not just one.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_EDI_HISTO_ExtLink" & Environment.NewLine &
						"       @ExtLinkID int," & Environment.NewLine &
						"       @ExtLinkType tinyint" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						"  SELECT *" & Environment.NewLine &
						"  FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
						"  WHERE ((ExtLinkID=@ExtLinkID) AND (ExtLinkType=@ExtLinkType))" & Environment.NewLine &
						"END")
			' Lists the history rows of one tiers, identified by the three-part key TypeTiers,
			' CpTiers and NumTiers; all three parts must match. Because = is never true against
			' null, a null argument returns no rows.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_EDI_HISTO_Tiers" & Environment.NewLine &
						"       @TypeTiers int," & Environment.NewLine &
						"       @CpTiers char(2)," & Environment.NewLine &
						"       @NumTiers char(8)" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						"     SELECT *" & Environment.NewLine &
						"     FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
						"     WHERE ((TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers))" & Environment.NewLine &
						"END")
			' Applies the same three-part tiers filter as the previous procedure and also requires
			' CdOrganisme to match.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_EDI_HISTO_TiersOrganisme" & Environment.NewLine &
						"       @TypeTiers int," & Environment.NewLine &
						"       @CpTiers char(2)," & Environment.NewLine &
						"       @NumTiers char(8)," & Environment.NewLine &
						"       @CdOrganisme char(5)" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						"     SELECT *" & Environment.NewLine &
						"     FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
						"     WHERE ((TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine &
						"END")
			' Returns all rows for the (ExtLinkID, ExtLinkType) pair. There is no ORDER BY, so the
			' row order is not defined.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_EDI_HISTO_ExtLink" & Environment.NewLine &
						"       @ExtLinkID int," & Environment.NewLine &
						"       @ExtLinkType tinyint" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						"  SELECT *" & Environment.NewLine &
						"  FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
						"  WHERE ((ExtLinkID=@ExtLinkID) AND (ExtLinkType=@ExtLinkType))" & Environment.NewLine &
						"END")
		End Sub

		''' <summary>
		''' Emits four procedures over FAC_EDI_HISTO_SUIVI. Its rows are addressed by the pair
		''' CdEditHisto and Rang, not by a generated id.
		''' </summary>
		Private Sub sp_FAC_EDI_HISTO_SUIVI()
			' The insert writes six columns and has no OUTPUT parameter, since the caller already
			' holds the (CdEditHisto, Rang) key it supplied. Update and delete both find rows by
			' that pair. In the update, the SET of CdEditHisto and Rang assigns the values the
			' WHERE just matched, so those two columns never change; moving an entry to another
			' rank takes a delete followed by an insert. If the pair occurs on several rows,
			' update and delete affect all of them. Any mode other than 'I', 'U' or 'D' does
			' nothing.
			EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_EDI_HISTO_SUIVI" & Environment.NewLine &
						"       @MODE char(1)," & Environment.NewLine &
						"       @CdEditHisto int," & Environment.NewLine &
						"       @Rang tinyint," & Environment.NewLine &
						"       @DtHeEdition datetime," & Environment.NewLine &
						"       @SuiviReponse bit," & Environment.NewLine &
						"       @CdReponse char(2)," & Environment.NewLine &
						"       @DtReponse datetime" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						Environment.NewLine &
						"     IF (@MODE='I')" & Environment.NewLine &
						"            BEGIN" & Environment.NewLine &
						"            INSERT INTO dbo.FAC_EDI_HISTO_SUIVI" & Environment.NewLine &
						"                   (CdEditHisto," & Environment.NewLine &
						"                    Rang," & Environment.NewLine &
						"                    DtHeEdition," & Environment.NewLine &
						"                    SuiviReponse," & Environment.NewLine &
						"                    CdReponse," & Environment.NewLine &
						"                    DtReponse)" & Environment.NewLine &
						"            VALUES" & Environment.NewLine &
						"                   (@CdEditHisto," & Environment.NewLine &
						"                    @Rang," & Environment.NewLine &
						"                    @DtHeEdition," & Environment.NewLine &
						"                    @SuiviReponse," & Environment.NewLine &
						"                    @CdReponse," & Environment.NewLine &
						"                    @DtReponse);" & Environment.NewLine &
						"            END" & Environment.NewLine &
						Environment.NewLine &
						"     IF (@MODE='U')" & Environment.NewLine &
						"            UPDATE dbo.FAC_EDI_HISTO_SUIVI" & Environment.NewLine &
						"            SET CdEditHisto=@CdEditHisto," & Environment.NewLine &
						"                Rang=@Rang," & Environment.NewLine &
						"                DtHeEdition=@DtHeEdition," & Environment.NewLine &
						"                SuiviReponse=@SuiviReponse," & Environment.NewLine &
						"                CdReponse=@CdReponse," & Environment.NewLine &
						"                DtReponse=@DtReponse" & Environment.NewLine &
						"            WHERE ((CdEditHisto=@CdEditHisto) AND (Rang=@Rang));" & Environment.NewLine &
						Environment.NewLine &
						"     IF (@MODE='D')" & Environment.NewLine &
						"            DELETE FROM dbo.FAC_EDI_HISTO_SUIVI" & Environment.NewLine &
						"            WHERE ((CdEditHisto=@CdEditHisto) AND (Rang=@Rang));" & Environment.NewLine &
						Environment.NewLine &
						"END")
			' Returns the follow-up entry with rank @Rang for one history record, or an empty set
			' if there is none.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_EDI_HISTO_SUIVI" & Environment.NewLine &
						"       @CdEditHisto int," & Environment.NewLine &
						"       @Rang tinyint" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						"     SELECT *" & Environment.NewLine &
						"     FROM dbo.FAC_EDI_HISTO_SUIVI" & Environment.NewLine &
						"     WHERE ((CdEditHisto=@CdEditHisto) AND (Rang=@Rang))" & Environment.NewLine &
						"END")
			' Returns all follow-up entries of one history record, sorted by ascending Rang, so
			' rank 1 comes before rank 2.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_EDI_HISTO_SUIVI" & Environment.NewLine &
						"       @CdEditHisto int" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						"     SELECT *" & Environment.NewLine &
						"     FROM dbo.FAC_EDI_HISTO_SUIVI" & Environment.NewLine &
						"     WHERE CdEditHisto=@CdEditHisto ORDER BY Rang ASC" & Environment.NewLine &
						"END")
			' Always returns one row with one unnamed column holding the highest Rang for the
			' record. When the record has no entries, MAX yields NULL instead of an empty result,
			' so readers must handle a null value. Rang is tinyint, so values range from 0 to 255.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getmax_FAC_EDI_HISTO_SUIVI" & Environment.NewLine &
						"       @CdEditHisto int" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						"     SELECT MAX(Rang)" & Environment.NewLine &
						"     FROM dbo.FAC_EDI_HISTO_SUIVI" & Environment.NewLine &
						"     WHERE CdEditHisto=@CdEditHisto" & Environment.NewLine &
						"END")
		End Sub

		''' <summary>
		''' Emits six procedures over FAC_ADH_PREL_AUTO. Each row holds a period from
		''' DtDebutAutorisation to DtFinAutorisation for one tiers, organisme and CdCatPrest, and
		''' the readers treat a null end date as open-ended.
		''' </summary>
		Private Sub sp_FAC_ADH_PREL_AUTO()
			' For 'I' the procedure inserts thirteen data columns and returns the new id through
			' @IdAdhesion via SCOPE_IDENTITY(). For 'U' it rewrites all thirteen columns of the
			' row matching @IdAdhesion, and for 'D' it deletes that row; other modes do nothing.
			' The procedure does not compare the period with other rows; that check lives in the
			' separate query sp_getchevauchement_FAC_ADH_PREL_AUTO. The bank fields are
			' fixed-length char columns, so shorter values are padded with spaces.
			EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_ADH_PREL_AUTO" & Environment.NewLine &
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
						"       @Observations varchar(255)" & Environment.NewLine &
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
						"                    Observations)" & Environment.NewLine &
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
						"                    @Observations)" & Environment.NewLine &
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
						"                Observations=@Observations" & Environment.NewLine &
						"            WHERE IdAdhesion=@IdAdhesion;" & Environment.NewLine &
						Environment.NewLine &
						"     IF (@MODE='D')" & Environment.NewLine &
						"            DELETE FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
						"            WHERE IdAdhesion=@IdAdhesion;" & Environment.NewLine &
						"END")
			' Returns the authorisations in force on @DtRecherche for one tiers, organisme and
			' category. A row qualifies when it starts on or before the search date and its end is
			' null or on or after that date; both bounds are inclusive. For example, a row from
			' day 10 to day 20 matches searches on days 10 through 20 but not day 21. A row from
			' day 10 with a null end matches any day from 10 onward. Several rows are returned if
			' their periods overlap.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_ADH_PREL_AUTO_TiersOrgaCatDt" & Environment.NewLine &
						"       @TypeTiers int," & Environment.NewLine &
						"       @CpTiers char(2)," & Environment.NewLine &
						"       @NumTiers char(8)," & Environment.NewLine &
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
						"        AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
						"        AND (CdCatPrest=@CdCatPrest)" & Environment.NewLine &
						"        AND (((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation IS NULL))" & Environment.NewLine &
						"          OR ((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation>=@DtRecherche)))" & Environment.NewLine &
						"           );" & Environment.NewLine &
						Environment.NewLine &
						"END")
			' Returns the authorisation with the given IdAdhesion, or an empty set if the id is
			' unknown.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_ADH_PREL_AUTO_Id" & Environment.NewLine &
						"       @IdAdhesion int" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						Environment.NewLine &
						"     SELECT * FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
						"     WHERE IdAdhesion=@IdAdhesion;" & Environment.NewLine &
						Environment.NewLine &
						"END")
			' Counts other rows for the same tiers, organisme and category whose period meets the
			' candidate period; IdAdhesion<>@IdAdhesion excludes the row being edited. @IdAdhesion
			' must not be null, because <> NULL is never true and the count would be 0. For an
			' open-ended candidate, a row counts if it starts on or after the candidate's start,
			' ends on or after it, or has no end. For a bounded candidate, a row counts if it
			' starts on or before the candidate's end and either ends on or after the candidate's
			' start or has no end. For example, an existing row covering days 10–20 is counted for
			' candidates "day 15 onward" and "days 5–12", but not for "day 25 onward" or "days
			' 1–5".
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getchevauchement_FAC_ADH_PREL_AUTO" & Environment.NewLine &
						"       @IdAdhesion int," & Environment.NewLine &
						"       @DtDebAutorisation datetime," & Environment.NewLine &
						"       @DtFinAutorisation datetime," & Environment.NewLine &
						"       @CdOrganisme char(5)," & Environment.NewLine &
						"       @TypeTiers int," & Environment.NewLine &
						"       @CpTiers char(2)," & Environment.NewLine &
						"       @NumTiers char(8)," & Environment.NewLine &
						"       @CdCatPrest varchar(5)" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						"     IF (@DtFinAutorisation is Null)" & Environment.NewLine &
						"          BEGIN" & Environment.NewLine &
						"               SELECT count(*)" & Environment.NewLine &
						"               FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
						"               WHERE ((IdAdhesion<>@IdAdhesion) AND (TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers) AND (CdCatPrest=@CdCatPrest) AND (CdOrganisme=@CdOrganisme) AND (DtDebutAutorisation>=@DtDebAutorisation)) OR ((IdAdhesion<>@IdAdhesion) AND (TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers) AND (CdCatPrest=@CdCatPrest) AND (CdOrganisme=@CdOrganisme) AND (DtFinAutorisation>=@DtDebAutorisation)) OR ((IdAdhesion<>@IdAdhesion) AND (TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers) AND (CdCatPrest=@CdCatPrest) AND (CdOrganisme=@CdOrganisme) AND (DtFinAutorisation Is Null))" & Environment.NewLine &
						"          END" & Environment.NewLine &
						"     ELSE" & Environment.NewLine &
						"          BEGIN" & Environment.NewLine &
						"               SELECT count(*)" & Environment.NewLine &
						"               FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
						"               WHERE ((IdAdhesion<>@IdAdhesion) AND (TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers) AND (CdCatPrest=@CdCatPrest) AND (CdOrganisme=@CdOrganisme) AND (DtDebutAutorisation<=@DtFinAutorisation) AND (DtFinAutorisation>=@DtDebAutorisation)) OR ((IdAdhesion<>@IdAdhesion) AND (TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers) AND (CdCatPrest=@CdCatPrest) AND (CdOrganisme=@CdOrganisme) AND (DtDebutAutorisation<=@DtFinAutorisation) AND (DtFinAutorisation is null))" & Environment.NewLine &
						"          END" & Environment.NewLine &
						"END")
			' With @OnlyActif=1 only rows with a null DtFinAutorisation are returned, so a row
			' whose end date is still in the future is left out. A value of 0 or null takes the
			' ELSE branch and returns every row. Both branches sort by the tiers key TypeTiers,
			' CpTiers, NumTiers.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_ADH_PREL_AUTO" & Environment.NewLine &
						"       @OnlyActif bit" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						Environment.NewLine &
						"     IF (@OnlyActif=1)" & Environment.NewLine &
						"        BEGIN" & Environment.NewLine &
						"              SELECT * FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
						"              WHERE DtFinAutorisation IS NULL" & Environment.NewLine &
						"              ORDER BY TypeTiers ASC, CpTiers ASC, NumTiers ASC;" & Environment.NewLine &
						"        END" & Environment.NewLine &
						"     ELSE" & Environment.NewLine &
						"        BEGIN" & Environment.NewLine &
						"              SELECT * FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
						"              ORDER BY TypeTiers ASC, CpTiers ASC, NumTiers ASC;" & Environment.NewLine &
						"        END" & Environment.NewLine &
						Environment.NewLine &
						"END")
			' Returns every authorisation of one tiers, whatever its organisme, category or dates.
			' The order is not defined.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_ADH_PREL_AUTO_Tiers" & Environment.NewLine &
						"       @TypeTiers int," & Environment.NewLine &
						"       @CpTiers char(2)," & Environment.NewLine &
						"       @NumTiers char(8)" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						Environment.NewLine &
						"     SELECT * FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
						"     WHERE ((TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers));" & Environment.NewLine &
						Environment.NewLine &
						"END")
			' Applies the same filter as sp_get_FAC_ADH_PREL_AUTO_TiersOrgaCatDt but returns one
			' row with a column Nb holding the number of matches. Nb is 0 when nothing matches, so
			' a caller can test for presence without reading rows.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getCount_FAC_ADH_PREL_AUTO_TiersOrgaCatDt" & Environment.NewLine &
						"       @TypeTiers int," & Environment.NewLine &
						"       @CpTiers char(2)," & Environment.NewLine &
						"       @NumTiers char(8)," & Environment.NewLine &
						"       @CdOrganisme char(5)," & Environment.NewLine &
						"       @CdCatPrest char(5)," & Environment.NewLine &
						"       @DtRecherche datetime" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						Environment.NewLine &
						"     SELECT COUNT(*) As Nb FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
						"     WHERE ((TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers)" & Environment.NewLine &
						"        AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
						"        AND (CdCatPrest=@CdCatPrest)" & Environment.NewLine &
						"        AND (((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation IS NULL))" & Environment.NewLine &
						"          OR ((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation>=@DtRecherche)))" & Environment.NewLine &
						"           );" & Environment.NewLine &
						Environment.NewLine &
						"END")
		End Sub

		''' <summary>
		''' Emits three procedures over FAC_ARTICLE, whose rows are tied to an invoice through
		''' CdFacture.
		''' </summary>
		Private Sub sp_FAC_ARTICLE()
			' For 'I' the procedure inserts five columns and returns the new id through @IdArticle
			' via SCOPE_IDENTITY(). For 'U' it rewrites all five columns of the row matching
			' @IdArticle, so null arguments store null. For 'D' it deletes that row. Any other
			' mode does nothing.
			EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_ARTICLE" & Environment.NewLine &
						"       @MODE char(1)," & Environment.NewLine &
						"       @IdArticle int OUTPUT," & Environment.NewLine &
						"       @CdFacture int," & Environment.NewLine &
						"       @NbElement int," & Environment.NewLine &
						"       @CdTarifArticle int," & Environment.NewLine &
						"       @Observations varchar(255)," & Environment.NewLine &
						"       @LieNbBovins bit" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						"     IF (@MODE='I')" & Environment.NewLine &
						"            BEGIN" & Environment.NewLine &
						"            INSERT INTO dbo.FAC_ARTICLE" & Environment.NewLine &
						"                   (CdFacture," & Environment.NewLine &
						"                    NbElement," & Environment.NewLine &
						"                    CdTarifArticle," & Environment.NewLine &
						"                    Observations," & Environment.NewLine &
						"                    LieNbBovins)" & Environment.NewLine &
						"            VALUES" & Environment.NewLine &
						"                   (@CdFacture," & Environment.NewLine &
						"                    @NbElement," & Environment.NewLine &
						"                    @CdTarifArticle," & Environment.NewLine &
						"                    @Observations," & Environment.NewLine &
						"                    @LieNbBovins);" & Environment.NewLine &
						"            SET @IdArticle = SCOPE_IDENTITY();" & Environment.NewLine &
						"            END" & Environment.NewLine &
						Environment.NewLine &
						"     IF (@MODE='U')" & Environment.NewLine &
						"            UPDATE dbo.FAC_ARTICLE" & Environment.NewLine &
						"            SET CdFacture=@CdFacture," & Environment.NewLine &
						"                NbElement=@NbElement," & Environment.NewLine &
						"                CdTarifArticle=@CdTarifArticle," & Environment.NewLine &
						"                Observations=@Observations," & Environment.NewLine &
						"                LieNbBovins=@LieNbBovins" & Environment.NewLine &
						"            WHERE IdArticle=@IdArticle;" & Environment.NewLine &
						Environment.NewLine &
						"     IF (@MODE='D')" & Environment.NewLine &
						"            DELETE FROM dbo.FAC_ARTICLE" & Environment.NewLine &
						"            WHERE IdArticle = @IdArticle;" & Environment.NewLine &
						Environment.NewLine &
						"END")
			' Returns the article with the given id, or an empty set if the id is unknown.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_ARTICLE" & Environment.NewLine &
						"       @IdArticle int" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						"     SELECT *" & Environment.NewLine &
						"     FROM dbo.FAC_ARTICLE" & Environment.NewLine &
						"     WHERE IdArticle=@IDArticle" & Environment.NewLine &
						"END")
			' Returns all articles of one invoice. There is no ORDER BY, so the row order is not
			' defined.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_ARTICLE" & Environment.NewLine &
						"       @CdFacture int" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine &
						"     SELECT *" & Environment.NewLine &
						"     FROM dbo.FAC_ARTICLE" & Environment.NewLine &
						"     WHERE CdFacture=@CdFacture" & Environment.NewLine &
						"END")
		End Sub

#End Region
	End Class
End Namespace
