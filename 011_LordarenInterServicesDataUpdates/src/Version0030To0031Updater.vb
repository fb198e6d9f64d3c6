' Moves the database from version 30 to 31 by redefining two stored procedures that look up
' automatic-debit authorisations for a party, organisation and benefit category on a given date.
' The constructor tells the base updater which worker, checker and version pair apply.
' FillSqlCommands queues the two ALTER PROCEDURE texts, the row query first and its count twin
' second.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    Friend NotInheritable Class Version0030To0031Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' The arguments 30 and 31 mark the schema version this updater starts from and the one it
        ''' leads to.
        ''' </summary>
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance,
                       New InterServicesDataChecker, 30, 31)
        End Sub

        ''' <summary>
        ''' Both statements use ALTER rather than drop and create, so each procedure must already
        ''' exist before this step runs.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()


            ' A NULL @NumDetenteur removes the holder filter, so authorisations of every holder
            ' for that party, organisation and category match; any other value keeps only that
            ' holder's rows. The date test is inclusive at both ends: an authorisation ending on
            ' the search date still matches, and a NULL end date means it stays open. A row whose
            ' DtDebutAutorisation is NULL never matches, because comparing NULL with the search
            ' date is not true.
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
"     IF (@NumDetenteur IS NULL)" & Environment.NewLine &
"      BEGIN" & Environment.NewLine &
"       SELECT * FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"       WHERE ((TypeTiers=@TypeTiers)" & Environment.NewLine &
"          AND (CpTiers=@CpTiers)" & Environment.NewLine &
"          AND (NumTiers=@NumTiers)" & Environment.NewLine &
"          AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
"          AND (CdCatPrest=@CdCatPrest)" & Environment.NewLine &
"          AND (((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation IS NULL))" & Environment.NewLine &
"            OR ((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation>=@DtRecherche)))" & Environment.NewLine &
"              );" & Environment.NewLine &
"      END" & Environment.NewLine &
"     ELSE" & Environment.NewLine &
"      BEGIN" & Environment.NewLine &
"       SELECT * FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"       WHERE ((TypeTiers=@TypeTiers)" & Environment.NewLine &
"          AND (CpTiers=@CpTiers)" & Environment.NewLine &
"          AND (NumTiers=@NumTiers)" & Environment.NewLine &
"          AND (NumDetenteur=@NumDetenteur)" & Environment.NewLine &
"          AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
"          AND (CdCatPrest=@CdCatPrest)" & Environment.NewLine &
"          AND (((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation IS NULL))" & Environment.NewLine &
"            OR ((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation>=@DtRecherche)))" & Environment.NewLine &
"              );" & Environment.NewLine &
"      END" & Environment.NewLine &
Environment.NewLine &
"END")

            ' Applies the same two-branch filter as the row query but returns a single row with
            ' the column Nb. Both WHERE clauses must be edited together with the procedure above,
            ' or the count will no longer equal the number of rows that query returns.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getCount_FAC_ADH_PREL_AUTO_TiersOrgaCatDt" & Environment.NewLine &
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
"     IF (@NumDetenteur IS NULL)" & Environment.NewLine &
"      BEGIN" & Environment.NewLine &
"       SELECT COUNT(*) As Nb FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"       WHERE ((TypeTiers=@TypeTiers)" & Environment.NewLine &
"          AND (CpTiers=@CpTiers)" & Environment.NewLine &
"          AND (NumTiers=@NumTiers)" & Environment.NewLine &
"          AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
"          AND (CdCatPrest=@CdCatPrest)" & Environment.NewLine &
"          AND (((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation IS NULL))" & Environment.NewLine &
"            OR ((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation>=@DtRecherche)))" & Environment.NewLine &
"              );" & Environment.NewLine &
"      END" & Environment.NewLine &
"     ELSE" & Environment.NewLine &
"      BEGIN" & Environment.NewLine &
"       SELECT COUNT(*) As Nb FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
"       WHERE ((TypeTiers=@TypeTiers)" & Environment.NewLine &
"          AND (CpTiers=@CpTiers)" & Environment.NewLine &
"          AND (NumTiers=@NumTiers)" & Environment.NewLine &
"          AND (NumDetenteur=@NumDetenteur)" & Environment.NewLine &
"          AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
"          AND (CdCatPrest=@CdCatPrest)" & Environment.NewLine &
"          AND (((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation IS NULL))" & Environment.NewLine &
"            OR ((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation>=@DtRecherche)))" & Environment.NewLine &
"              );" & Environment.NewLine &
"      END" & Environment.NewLine &
Environment.NewLine &
"END")

        End Sub

    End Class
End Namespace
