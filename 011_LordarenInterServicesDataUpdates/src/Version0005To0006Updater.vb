' Brings the database schema from version 5 to version 6 by handing a fixed list of T-SQL scripts
' to the inherited updater machinery. The constructor gives the base class a data worker, a
' checker and the two version numbers. The FillSqlCommands override then enqueues the scripts one
' after another. Five scripts redefine existing stored procedures: one for per-account counts and
' four for date-range overlap checks. Two scripts add new procedures that read FAC_ADH_PREL_AUTO
' rows. Each script is a complete procedure definition built by joining lines with
' Environment.NewLine.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.InterServices.Core
Imports System.Data.SqlClient

Namespace Lordaren.InterServices.Data.Updates
Friend NotInheritable Class Version0005To0006Updater
  Inherits BaseSqlServerUpdater

  ''' <summary>
  ''' Takes no arguments, so the class can be instantiated without outside state; everything it
  ''' needs is fixed in the base constructor call.
  ''' </summary>
  Public Sub New()
    ' The literals 5 and 6 match the version numbers in the class name. A fresh worker from
    ' InterServicesDataWorker.NewInstance and a new checker are passed on each construction rather
    ' than shared.
    MyBase.New(InterServicesDataWorker.NewInstance(),
               New InterServicesDataChecker(),
               5,
               6)
  End Sub

  ''' <summary>
  ''' Each procedure is enqueued as its own script because SQL Server requires CREATE or ALTER
  ''' PROCEDURE to be the only statement in its batch. The first five scripts use ALTER, so those
  ''' procedures must already exist. The last two use CREATE, so they fail if they already exist. In
  ''' the four overlap procedures, a NULL id is replaced by -1, because Id&lt;&gt;NULL would match
  ''' no row at all. For an open-ended new range, a row is counted if its start is on or after the
  ''' new start, its end is on or after the new start, or it has no end. Example: a row spanning day
  ''' 10 to 20 with a new start of 15 is counted, because 20&gt;=15. A row spanning day 5 to 8 with
  ''' a new start of 10 is not counted.
  ''' </summary>
  Protected Overrides Sub FillSqlCommands()
    ' Builds one row per FAC_COMPTES account of the organisme whose DtFinValidite is NULL. The
    ' RIGHT JOIN keeps every such account and attaches the count of V_FAC_A_FACTURER rows for the
    ' same year, invoice type and organisme whose DtFinRatt is NULL. An account with no matching
    ' rows gets NbFactures NULL, not 0. The input parameters are echoed back as TypeFact and
    ' CdAnnee on every row.
    Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_ElementsAFacturerParComptePourAnneeOrganismeType" & Environment.NewLine &
                       "       @Annee char(2)," & Environment.NewLine &
                       "       @TypeFacture char(1)," & Environment.NewLine &
                       "       @CdOrganisme char(5)" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine & Environment.NewLine &
                       "     SELECT co.*," & Environment.NewLine &
                       "            RqNb.NbFactures," & Environment.NewLine &
                       "            @TypeFacture AS TypeFact," & Environment.NewLine &
                       "            @Annee AS CdAnnee" & Environment.NewLine &
                       "     FROM" & Environment.NewLine &
                       "         (SELECT IdCompte," & Environment.NewLine &
                       "                 Count(IDFacture) AS NbFactures" & Environment.NewLine &
                       "          FROM dbo.V_FAC_A_FACTURER" & Environment.NewLine &
                       "          WHERE ((Annee=@Annee)" & Environment.NewLine &
                       "             AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                       "             AND (TypeFacture=@TypeFacture)" & Environment.NewLine &
                       "             AND (DtFinRatt IS NULL))" & Environment.NewLine &
                       "          GROUP BY IdCompte" & Environment.NewLine &
                       "         ) AS RqNb" & Environment.NewLine &
                       "     RIGHT JOIN" & Environment.NewLine &
                       "         (SELECT *" & Environment.NewLine &
                       "          FROM dbo.FAC_COMPTES" & Environment.NewLine &
                       "          WHERE ((CdOrganisme=@CdOrganisme) AND (DtFinValidite IS NULL))" & Environment.NewLine &
                       "         ) AS co" & Environment.NewLine &
                       "     ON RqNb.IdCompte = co.IdCompte;" & Environment.NewLine & Environment.NewLine &
                       "END")

    '############################################################################################
    Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getchevauchement_FAC_ADH_PREL_AUTO" & Environment.NewLine &
                       "       @IdAdhesion int," & Environment.NewLine &
                       "       @DtDebAutorisation datetime," & Environment.NewLine &
                       "       @DtFinAutorisation datetime," & Environment.NewLine &
                       "       @CdOrganisme char(5)," & Environment.NewLine &
                       "       @TypeTiers int," & Environment.NewLine &
                       "       @CpTiers char(2)," & Environment.NewLine &
                       "       @NumTiers char(8)," & Environment.NewLine &
                       "       @CdCatPrest varchar(5)" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine & Environment.NewLine &
                       "     IF (@IdAdhesion Is Null) SET @IdAdhesion=-1;" & Environment.NewLine & Environment.NewLine &
                       "     IF (@DtFinAutorisation is Null)" & Environment.NewLine &
                       "          BEGIN" & Environment.NewLine &
                       "               SELECT count(*)" & Environment.NewLine &
                       "               FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
                       "               WHERE ((IdAdhesion<>@IdAdhesion) AND (TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers) AND (CdCatPrest=@CdCatPrest) AND (CdOrganisme=@CdOrganisme) AND (DtDebutAutorisation>=@DtDebAutorisation))" & Environment.NewLine &
                       "                  OR ((IdAdhesion<>@IdAdhesion) AND (TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers) AND (CdCatPrest=@CdCatPrest) AND (CdOrganisme=@CdOrganisme) AND (DtFinAutorisation>=@DtDebAutorisation))" & Environment.NewLine &
                       "                  OR ((IdAdhesion<>@IdAdhesion) AND (TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers) AND (CdCatPrest=@CdCatPrest) AND (CdOrganisme=@CdOrganisme) AND (DtFinAutorisation Is Null))" & Environment.NewLine &
                       "          END" & Environment.NewLine &
                       "     ELSE" & Environment.NewLine &
                       "          BEGIN" & Environment.NewLine &
                       "               SELECT count(*)" & Environment.NewLine &
                       "               FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
                       "               WHERE ((IdAdhesion<>@IdAdhesion) AND (TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers) AND (CdCatPrest=@CdCatPrest) AND (CdOrganisme=@CdOrganisme) AND (DtDebutAutorisation<=@DtFinAutorisation) AND (DtFinAutorisation>=@DtDebAutorisation) )" & Environment.NewLine &
                       "                  OR ((IdAdhesion<>@IdAdhesion) AND (TypeTiers=@TypeTiers) AND (CpTiers=@CpTiers) AND (NumTiers=@NumTiers) AND (CdCatPrest=@CdCatPrest) AND (CdOrganisme=@CdOrganisme) AND (DtDebutAutorisation<=@DtFinAutorisation) AND (DtFinAutorisation Is Null))" & Environment.NewLine &
                       "          END" & Environment.NewLine & Environment.NewLine &
                       "END")

    '############################################################################################
    Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getchevauchement_FAC_COMPTES" & Environment.NewLine &
                       "       @IdCompte int," & Environment.NewLine &
                       "       @DtDebValidite datetime," & Environment.NewLine &
                       "       @DtFinValidite datetime," & Environment.NewLine &
                       "       @CdOrganisme char(5)," & Environment.NewLine &
                       "       @NumCompte varchar(10)," & Environment.NewLine &
                       "       @RefComptaAnalytique varchar(20)" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine & Environment.NewLine &
                       "     IF (@IdCompte Is Null) SET @IdCompte=-1;" & Environment.NewLine & Environment.NewLine &
                       "     IF (@DtFinValidite is Null)" & Environment.NewLine &
                       "          BEGIN" & Environment.NewLine &
                       "               SELECT count(*)" & Environment.NewLine &
                       "               FROM dbo.FAC_COMPTES" & Environment.NewLine &
                       "               WHERE ((IdCompte<>@IdCompte) AND (NumCompte=@NumCompte) AND (RefComptaAnalytique=@RefComptaAnalytique) AND (CdOrganisme=@CdOrganisme) AND (DtDebValidite>=@DtDebValidite))" & Environment.NewLine &
                       "                  OR ((IdCompte<>@IdCompte) AND (NumCompte=@NumCompte) AND (RefComptaAnalytique=@RefComptaAnalytique) AND (CdOrganisme=@CdOrganisme) AND (DtFinValidite>=@DtDebValidite))" & Environment.NewLine &
                       "                  OR ((IdCompte<>@IdCompte) AND (NumCompte=@NumCompte) AND (RefComptaAnalytique=@RefComptaAnalytique) AND (CdOrganisme=@CdOrganisme) AND (DtFinValidite Is Null))" & Environment.NewLine &
                       "          END" & Environment.NewLine &
                       "     ELSE" & Environment.NewLine &
                       "          BEGIN" & Environment.NewLine &
                       "               SELECT count(*)" & Environment.NewLine &
                       "               FROM dbo.FAC_COMPTES" & Environment.NewLine &
                       "               WHERE ((IdCompte<>@IdCompte) AND (NumCompte=@NumCompte) AND (RefComptaAnalytique=@RefComptaAnalytique) AND (CdOrganisme=@CdOrganisme) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite>=@DtDebValidite) )" & Environment.NewLine &
                       "                  OR ((IdCompte<>@IdCompte) AND (NumCompte=@NumCompte) AND (RefComptaAnalytique=@RefComptaAnalytique) AND (CdOrganisme=@CdOrganisme) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite Is Null))" & Environment.NewLine &
                       "          END" & Environment.NewLine & Environment.NewLine &
                       "END")

    '############################################################################################
    Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getchevauchement_FAC_RATT_COMPTES" & Environment.NewLine &
                       "       @IdRattCompte int," & Environment.NewLine &
                       "       @DtDebRatt datetime," & Environment.NewLine &
                       "       @DtFinRatt datetime," & Environment.NewLine &
                       "       @CdCompte int," & Environment.NewLine &
                       "       @CdPrestation int" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine & Environment.NewLine &
                       "     IF (@IdRattCompte Is Null) SET @IdRattCompte=-1;" & Environment.NewLine & Environment.NewLine &
                       "     IF (@DtFinRatt is Null)" & Environment.NewLine &
                       "          BEGIN" & Environment.NewLine &
                       "               SELECT count(*)" & Environment.NewLine &
                       "               FROM dbo.FAC_RATT_COMPTES" & Environment.NewLine &
                       "               WHERE ((IdRattCompte<>@IdRattCompte) AND (CdCompte=@CdCompte) AND (CdPrestation=@CdPrestation) AND (DtDebRatt>=@DtDebRatt))" & Environment.NewLine &
                       "                  OR ((IdRattCompte<>@IdRattCompte) AND (CdCompte=@CdCompte) AND (CdPrestation=@CdPrestation) AND (DtFinRatt>=@DtDebRatt))" & Environment.NewLine &
                       "                  OR ((IdRattCompte<>@IdRattCompte) AND (CdCompte=@CdCompte) AND (CdPrestation=@CdPrestation) AND (DtFinRatt Is Null))" & Environment.NewLine &
                       "          END" & Environment.NewLine &
                       "     ELSE" & Environment.NewLine &
                       "          BEGIN" & Environment.NewLine &
                       "               SELECT count(*)" & Environment.NewLine &
                       "               FROM dbo.FAC_RATT_COMPTES" & Environment.NewLine &
                       "               WHERE ((IdRattCompte<>@IdRattCompte) AND (CdCompte=@CdCompte) AND (CdPrestation=@CdPrestation) AND (DtDebRatt<=@DtFinRatt) AND (DtFinRatt>=@DtDebRatt) )" & Environment.NewLine &
                       "                  OR ((IdRattCompte<>@IdRattCompte) AND (CdCompte=@CdCompte) AND (CdPrestation=@CdPrestation) AND (DtDebRatt<=@DtFinRatt) AND (DtFinRatt Is Null))" & Environment.NewLine &
                       "          END" & Environment.NewLine & Environment.NewLine &
                       "END")

    '############################################################################################
    Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getchevauchement_FAC_TARIF_ARTICLE" & Environment.NewLine &
                       "       @IdTarifArticle int," & Environment.NewLine &
                       "       @DtDebValidite datetime," & Environment.NewLine &
                       "       @DtFinValidite datetime," & Environment.NewLine &
                       "       @CdOrganisme char(5)," & Environment.NewLine &
                       "       @CdCategorie varchar(5)," & Environment.NewLine &
                       "       @CdReference varchar(10)" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine & Environment.NewLine &
                       "     IF (@IdTarifArticle Is Null) SET @IdTarifArticle=-1;" & Environment.NewLine & Environment.NewLine &
                       "     IF (@DtFinValidite is Null)" & Environment.NewLine &
                       "          BEGIN" & Environment.NewLine &
                       "               SELECT count(*)" & Environment.NewLine &
                       "               FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
                       "               WHERE ((IdTarifArticle<>@IdTarifArticle) AND (CdCategorie=@CdCategorie) AND (CdReference=@CdReference) AND (CdOrganisme=@CdOrganisme) AND (DtDebValidite>=@DtDebValidite))" & Environment.NewLine &
                       "                  OR ((IdTarifArticle<>@IdTarifArticle) AND (CdCategorie=@CdCategorie) AND (CdReference=@CdReference) AND (CdOrganisme=@CdOrganisme) AND (DtFinValidite>=@DtDebValidite))" & Environment.NewLine &
                       "                  OR ((IdTarifArticle<>@IdTarifArticle) AND (CdCategorie=@CdCategorie) AND (CdReference=@CdReference) AND (CdOrganisme=@CdOrganisme) AND (DtFinValidite Is Null))" & Environment.NewLine &
                       "          END" & Environment.NewLine &
                       "     ELSE" & Environment.NewLine &
                       "          BEGIN" & Environment.NewLine &
                       "               SELECT count(*)" & Environment.NewLine &
                       "               FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
                       "               WHERE ((IdTarifArticle<>@IdTarifArticle) AND (CdCategorie=@CdCategorie) AND (CdReference=@CdReference) AND (CdOrganisme=@CdOrganisme) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite>=@DtDebValidite) )" & Environment.NewLine &
                       "                  OR ((IdTarifArticle<>@IdTarifArticle) AND (CdCategorie=@CdCategorie) AND (CdReference=@CdReference) AND (CdOrganisme=@CdOrganisme) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite Is Null))" & Environment.NewLine &
                       "          END" & Environment.NewLine & Environment.NewLine &
                       "END")

    '############################################################################################
    Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_ADH_PREL_AUTO_CatPrest_DtRech" & Environment.NewLine &
                       "       @CdCatPrest varchar(5)," & Environment.NewLine &
                       "       @CdOrganisme char(5)," & Environment.NewLine &
                       "       @DtRech datetime" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine & Environment.NewLine &
                       "     SELECT *" & Environment.NewLine &
                       "     FROM dbo.FAC_ADH_PREL_AUTO p" & Environment.NewLine &
                       "     WHERE ((p.CdCatPrest=@CdCatPrest) AND (p.CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                       "         AND (((p.DtDebutAutorisation<=@DtRech) AND (p.DtFinAutorisation>=@DtRech))" & Environment.NewLine &
                       "             OR" & Environment.NewLine &
                       "             ((p.DtDebutAutorisation<=@DtRech) AND (p.DtFinAutorisation Is Null))" & Environment.NewLine &
                       "            ))" & Environment.NewLine &
                       "     ORDER BY TypeTiers ASC, CpTiers ASC, NumTiers ASC;" & Environment.NewLine & Environment.NewLine &
                       "END")

    '############################################################################################
    Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_ADH_PREL_AUTO_CatPrest" & Environment.NewLine &
                       "       @CdCatPrest varchar(5)," & Environment.NewLine &
                       "       @CdOrganisme char(5)," & Environment.NewLine &
                       "       @bOnlyLast bit" & Environment.NewLine &
                       "AS" & Environment.NewLine &
                       "BEGIN" & Environment.NewLine & Environment.NewLine &
                       "     IF (@bOnlyLast=1)" & Environment.NewLine &
                       "       BEGIN" & Environment.NewLine &
                       "            SELECT a.*" & Environment.NewLine &
                       "            FROM dbo.FAC_ADH_PREL_AUTO a" & Environment.NewLine &
                       "            INNER JOIN (SELECT p.TypeTiers," & Environment.NewLine &
                       "                               p.CpTiers," & Environment.NewLine &
                       "                               p.NumTiers," & Environment.NewLine &
                       "                               p.CdOrganisme," & Environment.NewLine &
                       "                               p.CdCatPrest," & Environment.NewLine &
                       "                               MAX(p.DtDebutAutorisation) AS LastDt" & Environment.NewLine &
                       "                        FROM dbo.FAC_ADH_PREL_AUTO p" & Environment.NewLine &
                       "                        WHERE ((p.CdCatPrest=@CdCatPrest) AND (p.CdOrganisme=@CdOrganisme))" & Environment.NewLine &
                       "                        GROUP BY p.TypeTiers, p.CpTiers, p.NumTiers, p.CdOrganisme, p.CdCatPrest" & Environment.NewLine &
                       "                       ) AS m" & Environment.NewLine &
                       "            ON ((a.TypeTiers=m.TypeTiers)" & Environment.NewLine &
                       "            AND (a.CpTiers=m.CpTiers)" & Environment.NewLine &
                       "            AND (a.NumTiers=m.NumTiers)" & Environment.NewLine &
                       "            AND (a.CdOrganisme=m.CdOrganisme)" & Environment.NewLine &
                       "            AND (a.CdCatPrest=m.CdCatPrest)" & Environment.NewLine &
                       "            AND (a.DtDebutAutorisation=m.LastDt))" & Environment.NewLine &
                       "       END" & Environment.NewLine &
                       "     ELSE" & Environment.NewLine &
                       "       BEGIN" & Environment.NewLine &
                       "            SELECT *" & Environment.NewLine &
                       "            FROM dbo.FAC_ADH_PREL_AUTO p" & Environment.NewLine &
                       "            WHERE ((p.CdCatPrest=@CdCatPrest) AND (p.CdOrganisme=@CdOrganisme))" & Environment.NewLine &
                       "            ORDER BY TypeTiers ASC, CpTiers ASC, NumTiers ASC;" & Environment.NewLine &
                       "       END" & Environment.NewLine & Environment.NewLine &
                       "END")
  End Sub

End Class
End Namespace
