' Queues the redefinition of two overlap checks, each returning how many other rows of its table
' share a period with the one given. Subscriptions are compared for the same herd with COSU at 0;
' complements are compared for the same herd, type and organism. A null end, given or stored, is
' treated as an open period. A null id becomes -1, so only a row with id -1 is excluded; a given
' id is excluded so that the row being edited is not counted against itself.
Imports GallaTor.Data

Namespace Lordaren.Elevage.Data.Updates
    Friend NotInheritable Class Version0008To0009Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater
        Public Sub New()
            MyBase.New(
                EdeDataWorker.NewInstance(),
                New EdeDataChecker(),
                8,
                9
            )
        End Sub


        ''' <summary>
        ''' Queues the subscription check first and the complement check second; both are ALTERs, so
        ''' both procedures must already exist. Ends are inclusive: given days 10 to 20, a row from
        ''' day 20 to 25 counts, as does one from day 5 with no end, while one ending on day 9 does
        ''' not.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' When the new end is null, a row counts if it starts on or after the new start, ends
            ' on or after it, or has no end, so a row that both starts and ends before the new
            ' start is left out. A null start in this branch still counts every open-ended row,
            ' since the first two tests yield unknown.
            Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_getchevauchement_MAT_ABONNEMENT" & Environment.NewLine &
"       @IdAbonnement int," & Environment.NewLine &
"       @DtDebAbonnement datetime," & Environment.NewLine &
"       @DtFinAbonnement datetime," & Environment.NewLine &
"       @Cheptel char(8)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
Environment.NewLine &
"     IF (@IdAbonnement Is Null) SET @IdAbonnement=-1;" & Environment.NewLine &
Environment.NewLine &
"     IF (@DtFinAbonnement is Null)" & Environment.NewLine &
"          BEGIN" & Environment.NewLine &
"               SELECT count(*)" & Environment.NewLine &
"               FROM ede.MAT_ABONNEMENT" & Environment.NewLine &
"               WHERE ((IdAbonnement<>@IdAbonnement) AND (NumCheptel=@Cheptel) AND (COSU=0) AND (DtDebAbonnement>=@DtDebAbonnement))" & Environment.NewLine &
"                  OR ((IdAbonnement<>@IdAbonnement) AND (NumCheptel=@Cheptel) AND (COSU=0) AND (DtFinAbonnement>=@DtDebAbonnement))" & Environment.NewLine &
"                  OR ((IdAbonnement<>@IdAbonnement) AND (NumCheptel=@Cheptel) AND (COSU=0) AND (DtFinAbonnement Is Null))" & Environment.NewLine &
"          END" & Environment.NewLine &
"     ELSE" & Environment.NewLine &
"          BEGIN" & Environment.NewLine &
"               SELECT count(*)" & Environment.NewLine &
"               FROM ede.MAT_ABONNEMENT" & Environment.NewLine &
"               WHERE ((IdAbonnement<>@IdAbonnement) AND (NumCheptel=@Cheptel) AND (COSU=0) AND (DtDebAbonnement<=@DtFinAbonnement) AND (DtFinAbonnement>=@DtDebAbonnement))" & Environment.NewLine &
"                  OR ((IdAbonnement<>@IdAbonnement) AND (NumCheptel=@Cheptel) AND (COSU=0) AND (DtDebAbonnement<=@DtFinAbonnement) AND (DtFinAbonnement Is Null))" & Environment.NewLine &
"          END" & Environment.NewLine &
Environment.NewLine &
"END")
            ' Same two-branch count as the subscription check, with no COSU test but with
            ' @CdTypeComplement and @CdOrganisme matched as well as the herd; a null in any of
            ' those three keys gives a count of 0.
            Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_getchevauchement_CHEP_COMPLEMENTS" & Environment.NewLine &
"       @IdComplement int," & Environment.NewLine &
"       @DtDebutValidite datetime," & Environment.NewLine &
"       @DtFinValidite datetime," & Environment.NewLine &
"       @CdOrganisme char(5)," & Environment.NewLine &
"       @Cheptel char(8)," & Environment.NewLine &
"       @CdTypeComplement varchar(10)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
Environment.NewLine &
Environment.NewLine &
"     IF (@IdComplement Is Null) SET @IdComplement=-1;" & Environment.NewLine &
Environment.NewLine &
"     IF (@DtFinValidite is Null)" & Environment.NewLine &
"          BEGIN" & Environment.NewLine &
"               SELECT count(*)" & Environment.NewLine &
"               FROM ede.CHEP_COMPLEMENTS" & Environment.NewLine &
"               WHERE ((IdComplement<>@IdComplement) AND (Cheptel=@Cheptel) AND (CdTypeComplement=@CdTypeComplement) AND (CdOrganisme=@CdOrganisme) AND (DtDebutValidite>=@DtDebutValidite))" & Environment.NewLine &
"                  OR ((IdComplement<>@IdComplement) AND (Cheptel=@Cheptel) AND (CdTypeComplement=@CdTypeComplement) AND (CdOrganisme=@CdOrganisme) AND (DtFinValidite>=@DtDebutValidite))" & Environment.NewLine &
"                  OR ((IdComplement<>@IdComplement) AND (Cheptel=@Cheptel) AND (CdTypeComplement=@CdTypeComplement) AND (CdOrganisme=@CdOrganisme) AND (DtFinValidite Is Null))" & Environment.NewLine &
"          END" & Environment.NewLine &
"     ELSE" & Environment.NewLine &
"          BEGIN" & Environment.NewLine &
"               SELECT count(*)" & Environment.NewLine &
"               FROM ede.CHEP_COMPLEMENTS" & Environment.NewLine &
"               WHERE ((IdComplement<>@IdComplement) AND (Cheptel=@Cheptel) AND (CdTypeComplement=@CdTypeComplement) AND (CdOrganisme=@CdOrganisme) AND (DtDebutValidite<=@DtFinValidite) AND (DtFinValidite>=@DtDebutValidite))" & Environment.NewLine &
"                  OR ((IdComplement<>@IdComplement) AND (Cheptel=@Cheptel) AND (CdTypeComplement=@CdTypeComplement) AND (CdOrganisme=@CdOrganisme) AND (DtDebutValidite<=@DtFinValidite) AND (DtFinValidite Is Null))" & Environment.NewLine &
"          END" & Environment.NewLine &
Environment.NewLine &
"END")
        End Sub
    End Class
End Namespace
