' Moves the database schema from version 82 to version 83 by queueing SQL statements that the base
' updater runs. VAT rates move out of the tariff table into a new table of dated VAT sectors, each
' tied to an accounting code. The statements build that table, its procedures and its seed rows,
' then link every tariff to a sector and rebuild the invoice views on the new link. Order matters
' throughout: the views are dropped first, the tariffs are backfilled before the old rate column
' goes, and the views are recreated last.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' One update step in a chain of schema updaters; its base class runs the queued commands, and
    ''' this class only supplies them.
    ''' </summary>
    Friend NotInheritable Class Version0082To0083Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            ' The worker and checker come from this data project, and 82 and 83 match the versions
            ' named by the class.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 82, 83)
        End Sub

        ''' <summary>
        ''' Queued statements form one ordered script, and later statements rely on objects that
        ''' earlier ones create or remove.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Both views are schema-bound, so the tables they read cannot be altered under them
            ' while they exist. The total view reads the article view, so it is dropped first.
            EnqueueDropView("dbo.V_FAC_ARTICLE_TOTAL")
            EnqueueDropView("dbo.V_FAC_ARTICLE")
            ' The column is added without NOT NULL because existing tariff rows have no value yet;
            ' it is tightened after the backfill further down.
            EnqueueCreateColumn("dbo", "FAC_TARIF_ARTICLE", "CdSecteurTVA", "int")

            ' Rates are stored as fractions, so decimal(4,3) holds values such as 0.196 or 0.2, up
            ' to 9.999. Each row is valid from DtDebValidite, and a null DtFinValidite means the
            ' row has no end.
            EnqueueWithInfo("CREATE TABLE [dbo].[FAC_SECTEUR_TVA] (" & Environment.NewLine &
"  [IdSecteurTVA] int IDENTITY(1, 1) NOT NULL," & Environment.NewLine &
"  [CdComptabilite] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [CodeTVA] varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
"  [TauxTVA] decimal(4, 3) NOT NULL," & Environment.NewLine &
"  [Libelle] varchar(50) NOT NULL," & Environment.NewLine &
"  [DtDebValidite] datetime NOT NULL," & Environment.NewLine &
"  [DtFinValidite] datetime NULL," & Environment.NewLine &
"  CONSTRAINT [FAC_SECTEUR_TVA_pk] PRIMARY KEY CLUSTERED ([IdSecteurTVA])" & Environment.NewLine &
"    WITH (" & Environment.NewLine &
"      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
"      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
")" & Environment.NewLine &
"ON [PRIMARY]")
            ' The index and the foreign key can only be created once the table exists; the key
            ' makes every sector's accounting code exist in REF_COMPTABILITE.
            EnqueueCreateIndex("dbo.FAC_SECTEUR_TVA", "FAC_SECTEUR_TVA_idx1", "CdComptabilite")
            EnqueueCreateForeignKey("dbo.FAC_SECTEUR_TVA", "FAC_SECTEUR_TVA_fk", "CdComptabilite", "dbo.REF_COMPTABILITE", "IdComptabilite")

            EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_SECTEUR_TVA" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @IdSecteurTVA int OUTPUT," & Environment.NewLine &
"       @CdComptabilite varchar(3)," & Environment.NewLine &
"       @CodeTVA varchar(4)," & Environment.NewLine &
"       @TauxTVA decimal(4,3)," & Environment.NewLine &
"       @Libelle varchar(50)," & Environment.NewLine &
"       @DtDebValidite datetime," & Environment.NewLine &
"       @DtFinValidite datetime" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     IF (@MODE='I')" & Environment.NewLine &
"            BEGIN" & Environment.NewLine &
"            INSERT INTO dbo.FAC_SECTEUR_TVA" & Environment.NewLine &
"                   (CdComptabilite," & Environment.NewLine &
"                    CodeTVA," & Environment.NewLine &
"                    TauxTVA," & Environment.NewLine &
"                    Libelle," & Environment.NewLine &
"                    DtDebValidite," & Environment.NewLine &
"                    DtFinValidite)" & Environment.NewLine &
"            VALUES" & Environment.NewLine &
"                   (@CdComptabilite," & Environment.NewLine &
"                    @CodeTVA," & Environment.NewLine &
"                    @TauxTVA," & Environment.NewLine &
"                    @Libelle," & Environment.NewLine &
"                    @DtDebValidite," & Environment.NewLine &
"                    @DtFinValidite);" & Environment.NewLine &
"            SET @IdSecteurTVA = SCOPE_IDENTITY();" & Environment.NewLine &
"            END" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='U')" & Environment.NewLine &
"            UPDATE dbo.FAC_SECTEUR_TVA" & Environment.NewLine &
"            SET CdComptabilite=@CdComptabilite," & Environment.NewLine &
"                CodeTVA=@CodeTVA," & Environment.NewLine &
"                TauxTVA=@TauxTVA," & Environment.NewLine &
"                Libelle=@Libelle," & Environment.NewLine &
"                DtDebValidite=@DtDebValidite," & Environment.NewLine &
"                DtFinValidite=@DtFinValidite" & Environment.NewLine &
"            WHERE IdSecteurTVA=@IdSecteurTVA;" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM dbo.FAC_SECTEUR_TVA" & Environment.NewLine &
"            WHERE IdSecteurTVA = @IdSecteurTVA;" & Environment.NewLine & Environment.NewLine &
"END")

            ' Returns the sector with the given id, or no row if none matches.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_SECTEUR_TVA" & Environment.NewLine &
"       @IdSecteurTva int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.FAC_SECTEUR_TVA" & Environment.NewLine &
"     WHERE IdSecteurTva=@IdSecteurTva" & Environment.NewLine &
"END")

            ' Returns one row whose NbUsed counts the tariffs pointing at the sector; 0 means no
            ' tariff uses it.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getused_FAC_SECTEUR_TVA" & Environment.NewLine &
"       @CdSecteurTva int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"  DECLARE @Nb AS int;" & Environment.NewLine & Environment.NewLine &
"  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine &
"           FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
"           WHERE CdSecteurTva=@CdSecteurTva);" & Environment.NewLine & Environment.NewLine &
"  SELECT @Nb AS NbUsed;" & Environment.NewLine & Environment.NewLine &
"END")

            ' Counts the other sectors with the same accounting code and VAT code whose validity
            ' overlaps the given period. A null id becomes -1, which an identity starting at 1
            ' never matches, so new rows compare against all rows. An open-ended period counts any
            ' row that starts or ends on or after its start, or has no end. A bounded period
            ' counts rows that start on or before its end and then end on or after its start or
            ' never end. Example: an existing row from day 10 to day 20 and a new period from day
            ' 15 to day 30 give 1.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getchevauchement_FAC_SECTEUR_TVA" & Environment.NewLine &
"       @IdSecteurTva int," & Environment.NewLine &
"       @DtDebValidite datetime," & Environment.NewLine &
"       @DtFinValidite datetime," & Environment.NewLine &
"       @CdComptabilite varchar(3)," & Environment.NewLine &
"       @CodeTva varchar(4)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     IF (@IdSecteurTva Is Null) SET @IdSecteurTva=-1;" & Environment.NewLine & Environment.NewLine &
"     IF (@DtFinValidite is Null)" & Environment.NewLine &
"          BEGIN" & Environment.NewLine &
"               SELECT count(*)" & Environment.NewLine &
"               FROM dbo.FAC_SECTEUR_TVA" & Environment.NewLine &
"               WHERE ((IdSecteurTva<>@IdSecteurTva) AND (CdComptabilite=@CdComptabilite) AND (CodeTva=@CodeTVA) AND (DtDebValidite>=@DtDebValidite))" & Environment.NewLine &
"                  OR ((IdSecteurTva<>@IdSecteurTva) AND (CdComptabilite=@CdComptabilite) AND (CodeTva=@CodeTVA) AND (DtFinValidite>=@DtDebValidite))" & Environment.NewLine &
"                  OR ((IdSecteurTva<>@IdSecteurTva) AND (CdComptabilite=@CdComptabilite) AND (CodeTva=@CodeTVA) AND (DtFinValidite Is Null))" & Environment.NewLine &
"          END" & Environment.NewLine &
"     ELSE" & Environment.NewLine &
"          BEGIN" & Environment.NewLine &
"               SELECT count(*)" & Environment.NewLine &
"               FROM dbo.FAC_SECTEUR_TVA" & Environment.NewLine &
"               WHERE ((IdSecteurTva<>@IdSecteurTva) AND (CdComptabilite=@CdComptabilite) AND (CodeTva=@CodeTVA) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite>=@DtDebValidite) )" & Environment.NewLine &
"                  OR ((IdSecteurTva<>@IdSecteurTva) AND (CdComptabilite=@CdComptabilite) AND (CodeTva=@CodeTVA) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite Is Null))" & Environment.NewLine &
"          END" & Environment.NewLine & Environment.NewLine &
"END")

            ' Counts the sector's tariffs whose validity leaves the given sector period: those
            ' starting before its start and, when an end is given, those ending after it. A tariff
            ' with a null end never meets the end test, because comparing with null is not true.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getIncoherent_FAC_SECTEUR_TVA" & Environment.NewLine &
"       @CdSecteurTva int," & Environment.NewLine &
"       @DtDebValidite datetime," & Environment.NewLine &
"       @DtFinValidite datetime" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     IF (@DtFinValidite is Null)" & Environment.NewLine &
"          BEGIN" & Environment.NewLine &
"               SELECT COUNT(*)" & Environment.NewLine &
"               FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
"               WHERE ((t.CdSecteurTva=@CdSecteurTva) AND (t.DtDebValidite<@DtDebValidite))" & Environment.NewLine &
"          END" & Environment.NewLine &
"     ELSE" & Environment.NewLine &
"          BEGIN" & Environment.NewLine &
"               SELECT COUNT(*)" & Environment.NewLine &
"               FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
"               WHERE ((t.CdSecteurTva=@CdSecteurTva) AND (t.DtDebValidite<@DtDebValidite)) OR ((t.CdSecteurTva=@CdSecteurTva) AND (t.DtFinValidite>@DtFinValidite))" & Environment.NewLine &
"          END" & Environment.NewLine &
"END")

            ' Returns every sector, whatever its validity.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_SECTEUR_TVA_All" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.FAC_SECTEUR_TVA" & Environment.NewLine &
"END")

            ' A sector counts as active when it starts on or before @Dt and either has no end or
            ' ends on or after @Dt, so both bounds are inclusive.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_SECTEUR_TVA_Actif" & Environment.NewLine &
"       @Dt datetime" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.FAC_SECTEUR_TVA" & Environment.NewLine &
"     WHERE (((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt)))" & Environment.NewLine &
"END")

            ' Uses the same active-date test, restricted to one accounting code.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_SECTEUR_TVA_ActifComptabilite" & Environment.NewLine &
"       @Dt datetime," & Environment.NewLine &
"       @CdComptabilite varchar(3)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     SELECT *" & Environment.NewLine &
"     FROM dbo.FAC_SECTEUR_TVA" & Environment.NewLine &
"     WHERE ((((DtDebValidite<=@Dt) AND (DtFinValidite IS NULL)) OR ((DtDebValidite<=@Dt) AND (DtFinValidite>=@Dt))) AND CdComptabilite=@CdComptabilite)" & Environment.NewLine &
"END")

            ' Seed rows go through the Action procedure in insert mode; the NULL id is only a
            ' placeholder for the output parameter. The date literals are written day first, so
            ' they are read as intended only when the session's date format puts the day first.
            ' For a given accounting code and VAT code, a closed row ends the day before the next
            ' row for that pair starts, so the overlap check finds no conflict.
            Enqueue("EXEC dbo.Action_FAC_SECTEUR_TVA @Mode='I', @IdSecteurTVA=NULL, @CdComptabilite='ALV', @CodeTVA='1', @TauxTVA=0.196, @Libelle='TVA collectée 19,6 %', @DtDebValidite='01/01/1950', @DtFinValidite='31/12/2013';")
            Enqueue("EXEC dbo.Action_FAC_SECTEUR_TVA @Mode='I', @IdSecteurTVA=NULL, @CdComptabilite='ATM', @CodeTVA='1', @TauxTVA=0.196, @Libelle='TVA collectée 19,6 %', @DtDebValidite='01/01/1950', @DtFinValidite='31/12/2013';")
            Enqueue("EXEC dbo.Action_FAC_SECTEUR_TVA @Mode='I', @IdSecteurTVA=NULL, @CdComptabilite='GDB', @CodeTVA='0', @TauxTVA=0, @Libelle='Exonéré', @DtDebValidite='01/01/1950', @DtFinValidite=NULL;")
            ' For this code and the next one, both VAT codes close on the same day, and no
            ' open-ended row follows them in this seed.
            Enqueue("EXEC dbo.Action_FAC_SECTEUR_TVA @Mode='I', @IdSecteurTVA=NULL, @CdComptabilite='CAB', @CodeTVA='HC', @TauxTVA=0, @Libelle='Exonéré', @DtDebValidite='01/01/1950', @DtFinValidite='30/06/2013';")
            Enqueue("EXEC dbo.Action_FAC_SECTEUR_TVA @Mode='I', @IdSecteurTVA=NULL, @CdComptabilite='CAB', @CodeTVA='C', @TauxTVA=0.196, @Libelle='TVA collectée 19,6 %', @DtDebValidite='01/01/1950', @DtFinValidite='30/06/2013';")
            Enqueue("EXEC dbo.Action_FAC_SECTEUR_TVA @Mode='I', @IdSecteurTVA=NULL, @CdComptabilite='CRA', @CodeTVA='HC', @TauxTVA=0, @Libelle='Exonéré', @DtDebValidite='01/01/1950', @DtFinValidite='30/06/2013';")
            Enqueue("EXEC dbo.Action_FAC_SECTEUR_TVA @Mode='I', @IdSecteurTVA=NULL, @CdComptabilite='CRA', @CodeTVA='C', @TauxTVA=0.196, @Libelle='TVA collectée 19,6 %', @DtDebValidite='01/01/1950', @DtFinValidite='30/06/2013';")
            ' These two rows for this code start later than the others and close at the same end
            ' date as the first two seed rows.
            Enqueue("EXEC dbo.Action_FAC_SECTEUR_TVA @Mode='I', @IdSecteurTVA=NULL, @CdComptabilite='CAR', @CodeTVA='HC', @TauxTVA=0, @Libelle='Exonéré', @DtDebValidite='01/01/2012', @DtFinValidite='31/12/2013';")
            Enqueue("EXEC dbo.Action_FAC_SECTEUR_TVA @Mode='I', @IdSecteurTVA=NULL, @CdComptabilite='CAR', @CodeTVA='C', @TauxTVA=0.196, @Libelle='TVA collectée 19,6 %', @DtDebValidite='01/01/2012', @DtFinValidite='31/12/2013';")
            ' The new rows for this code use different VAT codes from the ones closed above, so
            ' the backfill matches a tariff by accounting code and rate, not by VAT code.
            Enqueue("EXEC dbo.Action_FAC_SECTEUR_TVA @Mode='I', @IdSecteurTVA=NULL, @CdComptabilite='CAR', @CodeTVA='C0', @TauxTVA=0, @Libelle='Exonéré', @DtDebValidite='01/01/2014', @DtFinValidite=NULL;")
            Enqueue("EXEC dbo.Action_FAC_SECTEUR_TVA @Mode='I', @IdSecteurTVA=NULL, @CdComptabilite='CAR', @CodeTVA='C1', @TauxTVA=0.2, @Libelle='TVA collectée 20 %', @DtDebValidite='01/01/2014', @DtFinValidite=NULL;")
            ' The open-ended rate for this code keeps VAT code 1 and starts the day after the row
            ' at 0.196 ends. Tariffs starting after that day therefore match this row when their
            ' rate is 0.2.
            Enqueue("EXEC dbo.Action_FAC_SECTEUR_TVA @Mode='I', @IdSecteurTVA=NULL, @CdComptabilite='ALV', @CodeTVA='1', @TauxTVA=0.2, @Libelle='TVA collectée 20 %', @DtDebValidite='01/01/2014', @DtFinValidite=NULL;")
            Enqueue("EXEC dbo.Action_FAC_SECTEUR_TVA @Mode='I', @IdSecteurTVA=NULL, @CdComptabilite='ATM', @CodeTVA='1', @TauxTVA=0.2, @Libelle='TVA collectée 20 %', @DtDebValidite='01/01/2014', @DtFinValidite=NULL;")

            ' Fills each tariff's sector by matching its organisation's accounting code and its
            ' old TauxTVA to the seeded sector with the latest start on or before the tariff's
            ' start. Example: a tariff at 0 starting in 2014 for a CAR organisation matches only
            ' the CAR C0 sector, not the HC one that ended in 2013. This must run before TauxTVA
            ' is dropped.
            EnqueueWithInfo("UPDATE dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
"SET CdSecteurTVA=Rq1.IdSecteurTVA" & Environment.NewLine &
"FROM (SELECT art.IdTarifArticle," & Environment.NewLine &
"       tva.IdSecteurTVA" & Environment.NewLine &
"FROM (dbo.FAC_TARIF_ARTICLE art INNER JOIN dbo.REF_ORGANISME org ON art.CdOrganisme = org.IdOrganisme)" & Environment.NewLine &
"LEFT JOIN dbo.FAC_SECTEUR_TVA tva ON org.CodeComptabilite = tva.CdComptabilite" & Environment.NewLine &
"WHERE art.TauxTVA=tva.TauxTVA AND art.DtDebValidite>=tva.DtDebValidite AND NOT EXISTS (SELECT * FROM dbo.FAC_SECTEUR_TVA tv2 WHERE tv2.CdComptabilite=tva.CdComptabilite AND tv2.TauxTVA=tva.TauxTVA AND tv2.DtDebValidite>tva.DtDebValidite AND tv2.DtDebValidite<=art.DtDebValidite)) AS Rq1" & Environment.NewLine &
"INNER JOIN dbo.FAC_TARIF_ARTICLE ON dbo.FAC_TARIF_ARTICLE.IdTarifArticle = Rq1.IdTarifArticle;")

            ' Setting NOT NULL fails if any tariff got no sector from the backfill, for example
            ' when no seeded row shares its organisation's accounting code and rate, or every
            ' matching row starts after the tariff.
            Enqueue("ALTER TABLE dbo.FAC_TARIF_ARTICLE ALTER COLUMN [CdSecteurTVA] int NOT NULL;")
            ' The old rate column can be dropped only now: the backfill has read it, and the
            ' schema-bound views that might lock it are gone.
            EnqueueDropColumn("dbo", "FAC_TARIF_ARTICLE", "TauxTVA")
            ' The index and key come after the backfill, so the key is checked against values
            ' taken from existing sector ids.
            EnqueueCreateIndex("dbo.FAC_TARIF_ARTICLE", "FAC_TARIF_ARTICLE_idx3", "CdSecteurTVA")
            EnqueueCreateForeignKey("dbo.FAC_TARIF_ARTICLE", "FAC_TARIF_ARTICLE_fk4", "CdSecteurTVA", "dbo.FAC_SECTEUR_TVA", "IdSecteurTVA")
            ' The new nullable column must exist before the procedure below is altered, because
            ' its INSERT and UPDATE name it.
            EnqueueCreateColumn("dbo", "FAC_TARIF_ARTICLE", "IdentifiantTechnique", "varchar(15)")


            ' The tariff procedure now takes a sector id and the new IdentifiantTechnique, and no
            ' longer takes a rate. Its I, U and D modes behave like those of the sector procedure.
            ' ALTER needs the procedure to exist already.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TARIF_ARTICLE" & Environment.NewLine &
"       @MODE char(1)," & Environment.NewLine &
"       @IdTarifArticle int OUTPUT," & Environment.NewLine &
"       @CdOrganisme char(5)," & Environment.NewLine &
"       @Libelle varchar(50)," & Environment.NewLine &
"       @MontantUnitHT decimal(10,4)," & Environment.NewLine &
"       @DtDebValidite datetime," & Environment.NewLine &
"       @DtFinValidite datetime," & Environment.NewLine &
"       @CdCategorie varchar(5)," & Environment.NewLine &
"       @CdReference varchar(10)," & Environment.NewLine &
"       @Remisable bit," & Environment.NewLine &
"       @CdCompteBudgetaire int," & Environment.NewLine &
"       @CdCompteAnalytique int," & Environment.NewLine &
"       @CdSecteurTVA int," & Environment.NewLine &
"       @IdentifiantTechnique varchar(15)" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
"     IF (@MODE='I')" & Environment.NewLine &
"            BEGIN" & Environment.NewLine &
"            INSERT INTO dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
"                   (CdOrganisme," & Environment.NewLine &
"                    Libelle," & Environment.NewLine &
"                    MontantUnitHT," & Environment.NewLine &
"                    DtDebValidite," & Environment.NewLine &
"                    DtFinValidite," & Environment.NewLine &
"                    CdCategorie," & Environment.NewLine &
"                    CdReference," & Environment.NewLine &
"                    Remisable," & Environment.NewLine &
"                    CdCompteBudgetaire," & Environment.NewLine &
"                    CdCompteAnalytique," & Environment.NewLine &
"                    CdSecteurTVA," & Environment.NewLine &
"                    IdentifiantTechnique)" & Environment.NewLine &
"            VALUES" & Environment.NewLine &
"                   (@CdOrganisme," & Environment.NewLine &
"                    @Libelle," & Environment.NewLine &
"                    @MontantUnitHT," & Environment.NewLine &
"                    @DtDebValidite," & Environment.NewLine &
"                    @DtFinValidite," & Environment.NewLine &
"                    @CdCategorie," & Environment.NewLine &
"                    @CdReference," & Environment.NewLine &
"                    @Remisable," & Environment.NewLine &
"                    @CdCompteBudgetaire," & Environment.NewLine &
"                    @CdCompteAnalytique," & Environment.NewLine &
"                    @CdSecteurTVA," & Environment.NewLine &
"                    @IdentifiantTechnique);" & Environment.NewLine &
"            SET @IdTarifArticle = SCOPE_IDENTITY();" & Environment.NewLine &
"            END" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='U')" & Environment.NewLine &
"            UPDATE dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
"            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
"                Libelle=@Libelle," & Environment.NewLine &
"                MontantUnitHT=@MontantUnitHT," & Environment.NewLine &
"                DtDebValidite=@DtDebValidite," & Environment.NewLine &
"                DtFinValidite=@DtFinValidite," & Environment.NewLine &
"                CdCategorie=@CdCategorie," & Environment.NewLine &
"                CdReference=@CdReference," & Environment.NewLine &
"                Remisable=@Remisable," & Environment.NewLine &
"                CdCompteBudgetaire=@CdCompteBudgetaire," & Environment.NewLine &
"                CdCompteAnalytique=@CdCompteAnalytique," & Environment.NewLine &
"                CdSecteurTVA=@CdSecteurTVA," & Environment.NewLine &
"                IdentifiantTechnique=@IdentifiantTechnique" & Environment.NewLine &
"            WHERE IdTarifArticle=@IdTarifArticle;" & Environment.NewLine & Environment.NewLine &
"     IF (@MODE='D')" & Environment.NewLine &
"            DELETE FROM dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
"            WHERE IdTarifArticle = @IdTarifArticle;" & Environment.NewLine & Environment.NewLine &
"END")

            ' Each article line is priced from its tariff and the tariff's sector, and every
            ' amount is cut to decimal(11,5). Example: 3 items at 10.0000 with a rate of 0.2 and a
            ' discount of 0.1 give BrutHT 30, BrutTVA 6, BrutTTC 36, RemiseHT 3, RemiseTVA 0.6,
            ' TotalHT 27, TotalTVA 5.4 and TotalTTC 32.4. The inner joins drop articles without a
            ' matching tariff or sector. Schema binding requires the two-part names used here.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_ARTICLE" & Environment.NewLine &
"WITH SCHEMABINDING" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT r.CdFacture," & Environment.NewLine &
"         r.IdArticle," & Environment.NewLine &
"         r.NbElement," & Environment.NewLine &
"         r.Libelle," & Environment.NewLine &
"         r.MontantUnitHT," & Environment.NewLine &
"         r.CodeTVA," & Environment.NewLine &
"         r.TauxTVA," & Environment.NewLine &
"         r.BrutHT," & Environment.NewLine &
"         r.BrutTVA," & Environment.NewLine &
"         (r.BrutHT+r.BrutTVA) AS BrutTTC," & Environment.NewLine &
"         r.Observations," & Environment.NewLine &
"         r.TauxRemise," & Environment.NewLine &
"         r.RemiseHT," & Environment.NewLine &
"         r.RemiseTVA," & Environment.NewLine &
"         (r.RemiseHT+r.RemiseTVA) AS RemiseTTC," & Environment.NewLine &
"         r.BrutHT-r.RemiseHT AS TotalHT," & Environment.NewLine &
"         r.BrutTVA-r.RemiseTVA AS TotalTVA," & Environment.NewLine &
"         ((r.BrutHT+r.BrutTVA) - (r.RemiseHT+R.RemiseTVA)) AS TotalTTC" & Environment.NewLine &
"  FROM (SELECT a.CdFacture," & Environment.NewLine &
"               a.IdArticle," & Environment.NewLine &
"               a.NbElement," & Environment.NewLine &
"               t.Libelle," & Environment.NewLine &
"               t.MontantUnitHT," & Environment.NewLine &
"               tva.CodeTVA," & Environment.NewLine &
"               tva.TauxTVA," & Environment.NewLine &
"               CONVERT(decimal(11,5),(a.NbElement*t.MontantUnitHT)) AS BrutHT," & Environment.NewLine &
"               CONVERT(decimal(11,5),((a.NbElement*t.MontantUnitHT)*tva.TauxTVA)) AS BrutTVA," & Environment.NewLine &
"               a.Observations," & Environment.NewLine &
"               a.TauxRemise," & Environment.NewLine &
"               CONVERT(decimal(11,5),((a.NbElement*t.MontantUnitHT)*a.TauxRemise)) AS RemiseHT," & Environment.NewLine &
"               CONVERT(decimal(11,5),(((a.NbElement*t.MontantUnitHT)*tva.TauxTVA)*a.TauxRemise)) AS RemiseTVA" & Environment.NewLine &
"         FROM dbo.FAC_ARTICLE a" & Environment.NewLine &
"         INNER JOIN dbo.FAC_TARIF_ARTICLE t ON a.CdTarifArticle = t.IdTarifArticle" & Environment.NewLine &
"         INNER JOIN dbo.FAC_SECTEUR_TVA tva ON t.CdSecteurTVA = tva.IdSecteurTVA) r;")

            ' Sums the article view per invoice, so an invoice with no article rows gets no row
            ' here. Each sum is converted to decimal(9,3), which rounds to three decimals; a sum
            ' above 999999.999 raises an overflow error. The view must be created after the
            ' article view it is bound to.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_ARTICLE_TOTAL" & Environment.NewLine &
"WITH SCHEMABINDING" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT CdFacture," & Environment.NewLine &
"         Count(IdArticle) AS NbArticles," & Environment.NewLine &
"         CONVERT(decimal(9,3),Sum(BrutHT)) AS FactureBrutHT," & Environment.NewLine &
"         CONVERT(decimal(9,3),Sum(BrutTVA)) AS FactureBrutTVA," & Environment.NewLine &
"         CONVERT(decimal(9,3),Sum(BrutTTC)) AS FactureBrutTTC," & Environment.NewLine &
"         CONVERT(decimal(9,3),Sum(RemiseHT)) AS FactureRemiseHT," & Environment.NewLine &
"         CONVERT(decimal(9,3),Sum(RemiseTVA)) AS FactureRemiseTVA," & Environment.NewLine &
"         CONVERT(decimal(9,3),Sum(RemiseTTC)) AS FactureRemiseTTC," & Environment.NewLine &
"         CONVERT(decimal(9,3),Sum(TotalHT)) AS FactureTotalHT," & Environment.NewLine &
"         CONVERT(decimal(9,3),Sum(TotalTVA)) AS FactureTotalTVA," & Environment.NewLine &
"         CONVERT(decimal(9,3),Sum(TotalTTC)) AS FactureTotalTTC" & Environment.NewLine &
"  FROM dbo.V_FAC_ARTICLE" & Environment.NewLine &
"  GROUP BY CdFacture;")
        End Sub

    End Class
End Namespace
