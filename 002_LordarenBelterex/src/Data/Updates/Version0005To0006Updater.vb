' Queues a batch of SQL Server statements for a base updater to run in order. The constructor
' gives the base a data worker, a checker and the integers 5 and 6. FillSqlCommands, the override
' the base exposes, calls the two private builders in a fixed sequence, and each builder appends
' its statements in the order they must run. The first builder recreates a results table and a
' stored procedure that finds free number ranges, then queues one call that fills the table. The
' second drops five schema-bound views and recreates them, putting each view after the ones it
' reads.
Imports GallaTor.Data

Namespace Lordaren.Belterex.Data.Updates

  ''' <summary>
  ''' Sealed and Friend, so it can only be created inside this assembly and cannot be extended by
  ''' other updaters.
  ''' </summary>
  Friend NotInheritable Class Version0005To0006Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    Public Sub New()
      ' Each instance gets a fresh data worker from the factory and a new checker. The integers 5
      ' and 6 go to the base as they appear in the class name, and nothing here checks them.
      MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 5, 6)
    End Sub

    ''' <summary>
    ''' Only queues statements and executes nothing itself. Whatever runs the queue later sees the
    ''' table and procedure statements before any of the view statements.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

      Maj_N98_TRANCHE_DISPONIBLE()
      ' The view rebuild does not touch the N98 objects, so these two calls could be swapped.
      ' Within each builder, however, the order of the queued statements matters.
      Maj_Vues_CheptelsActifs()

    End Sub

    ''' <summary>
    ''' Queues, in order: drop the table, create it, drop the procedure, create it, run it. The
    ''' procedure's TRUNCATE and INSERTs need the table to exist, and the EXEC needs the procedure,
    ''' so reordering these calls breaks the batch.
    ''' </summary>
    Private Sub Maj_N98_TRANCHE_DISPONIBLE()

      ' The second argument is passed as True on every drop in this class. Dropping first lets the
      ' CREATE that follows run again on a database that already holds the table.
      EnqueueDropTable("[stats].[N98_TRANCHE_DISPONIBLE]", True)

      ' Each row is one gap: a free run of 10-character numbers, each end's last four characters,
      ' and the count of numbers in the run. The clustered key on NumeroDebut allows only one gap
      ' per start number, which holds because gaps never overlap.
      EnqueueWithInfo("CREATE TABLE [stats].[N98_TRANCHE_DISPONIBLE] (" & Environment.NewLine &
                      "  [NumeroDebut] char(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [NumeroTravailDebut] char(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [NumeroFin] char(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [NumeroTravailFin] char(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [Nombre] int NOT NULL," & Environment.NewLine &
                      "  CONSTRAINT [N98_TRANCHE_DISPONIBLE_pk] PRIMARY KEY CLUSTERED ([NumeroDebut])" & Environment.NewLine &
                      ")" & Environment.NewLine &
                      "ON [PRIMARY]")

      ' The procedure depends on the table only through statements inside its body. It is still
      ' dropped and recreated after the table so that the EXEC runs against the new table layout.
      EnqueueDropProcedure("stats.sp_ChercheTrancheN98Disponible", True)

      ' The body walks used numbers between the two bounds in SKB rows with TypeBou '4', in
      ' ascending order. A sentinel, one past the upper bound, is added by UNION, which also
      ' removes duplicates, so the final gap up to the bound is reported. @LastNumBovin starts one
      ' below the lower bound, and a row is written whenever the fetched number is not
      ' @LastNumBovin+1. Example: last 6770550000, fetched 6770550003 gives start 6770550001, end
      ' 6770550002 and Nombre 6770550003-6770550000-1=2. When no SKB rows match, only the sentinel
      ' is fetched, and the whole range becomes one row.
      EnqueueWithInfo("CREATE PROCEDURE stats.sp_ChercheTrancheN98Disponible" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "  -- Paramètres" & Environment.NewLine &
                      "  DECLARE @DebTrancheN98 AS CHAR(10);" & Environment.NewLine &
                      "  DECLARE @FinTrancheN98 AS CHAR(10);" & Environment.NewLine &
                      "  DECLARE @LastNumBovin AS BIGINT;" & Environment.NewLine & Environment.NewLine &
                      "  SET @DebTrancheN98='6770550001';" & Environment.NewLine &
                      "  SET @FinTrancheN98='6770999999';" & Environment.NewLine &
                      "  SET @LastNumBovin=(CONVERT(BIGINT,@DebTrancheN98)-1);" & Environment.NewLine & Environment.NewLine &
                      "  -- Vidange de la table de stockage des résultats" & Environment.NewLine &
                      "  TRUNCATE TABLE stats.N98_TRANCHE_DISPONIBLE;" & Environment.NewLine & Environment.NewLine &
                      "  -- REQUETE N98 ATTRIBUEES" & Environment.NewLine &
                      "  DECLARE Curseur CURSOR FOR" & Environment.NewLine &
                      "  SELECT Bovin FROM" & Environment.NewLine &
                      "  (SELECT Bovin FROM belterex.SKB" & Environment.NewLine &
                      "   WHERE ((Bovin BETWEEN @DebTrancheN98 AND @FinTrancheN98)" & Environment.NewLine &
                      "   AND (belterex.SKB.TypeBou='4'))" & Environment.NewLine &
                      "   UNION" & Environment.NewLine &
                      "   SELECT CONVERT(VARCHAR(12), CONVERT(BIGINT,@FinTrancheN98) + 1) AS Bovin" & Environment.NewLine &
                      "  ) AS N98" & Environment.NewLine &
                      "  ORDER BY Bovin ASC  ;" & Environment.NewLine & Environment.NewLine & Environment.NewLine & Environment.NewLine &
                      "  -- DEBUT TRAITEMENT ----------------------" & Environment.NewLine &
                      "  OPEN Curseur;" & Environment.NewLine &
                      "  DECLARE @NumBovin varchar(12);" & Environment.NewLine &
                      "  DECLARE @NumBovinInt BIGINT;" & Environment.NewLine &
                      "  DECLARE @FirstNumBovinTexte varchar(10);" & Environment.NewLine &
                      "  DECLARE @LastNumBovinTexte varchar(10);" & Environment.NewLine & Environment.NewLine & Environment.NewLine &
                      "  FETCH NEXT FROM Curseur INTO @NumBovin" & Environment.NewLine &
                      "  WHILE @@FETCH_STATUS = 0" & Environment.NewLine &
                      "  BEGIN" & Environment.NewLine & Environment.NewLine &
                      "    SET @NumBovinInt = CONVERT(BIGINT,RTRIM(@NumBovin));" & Environment.NewLine & Environment.NewLine &
                      "    IF ((@LastNumBovin+1) <> @NumBovinInt)" & Environment.NewLine &
                      "    BEGIN" & Environment.NewLine & Environment.NewLine &
                      "      SET @FirstNumBovinTexte = CONVERT(VARCHAR(10),(@LastNumBovin+1))" & Environment.NewLine &
                      "      SET @LastNumBovinTexte = CONVERT(VARCHAR(10),(@NumBovinInt-1))" & Environment.NewLine & Environment.NewLine &
                      "      INSERT INTO stats.N98_TRANCHE_DISPONIBLE" & Environment.NewLine &
                      "          (NumeroDebut," & Environment.NewLine &
                      "           NumeroTravailDebut," & Environment.NewLine &
                      "           NumeroFin," & Environment.NewLine &
                      "           NumeroTravailFin," & Environment.NewLine &
                      "           Nombre)" & Environment.NewLine &
                      "      VALUES" & Environment.NewLine &
                      "          (@FirstNumBovinTexte," & Environment.NewLine &
                      "           RIGHT(@FirstNumBovinTexte,4)," & Environment.NewLine &
                      "           @LastNumBovinTexte," & Environment.NewLine &
                      "           RIGHT(@LastNumBovinTexte,4)," & Environment.NewLine &
                      "           (@NumBovinInt-@LastNumBovin-1));" & Environment.NewLine &
                      "    END" & Environment.NewLine & Environment.NewLine &
                      "    SET @LastNumBovin=@NumBovinInt;" & Environment.NewLine & Environment.NewLine &
                      "    FETCH NEXT FROM Curseur INTO @NumBovin" & Environment.NewLine & Environment.NewLine &
                      "  END" & Environment.NewLine &
                      "  CLOSE Curseur;" & Environment.NewLine &
                      "  DEALLOCATE Curseur;" & Environment.NewLine &
                      "  -- FIN TRAITEMENT --------------------------" & Environment.NewLine & Environment.NewLine & Environment.NewLine & Environment.NewLine &
                      "  -- Suppression des lignes indiquant uniquement un numéro '0000'" & Environment.NewLine &
                      "  DELETE FROM stats.N98_TRANCHE_DISPONIBLE" & Environment.NewLine &
                      "  WHERE ((RIGHT(RTRIM(NumeroDebut),4)='0000')" & Environment.NewLine &
                      "     AND (RIGHT(RTRIM(NumeroFin),4)='0000'));" & Environment.NewLine & Environment.NewLine &
                      "  -- Modification du numéro fin s'il termine par '0000'" & Environment.NewLine &
                      "  UPDATE stats.N98_TRANCHE_DISPONIBLE" & Environment.NewLine &
                      "  SET NumeroFin = CONVERT(VARCHAR(12), CONVERT(BIGINT,NumeroFin) - 1)," & Environment.NewLine &
                      "      NumeroTravailFin = '9999'," & Environment.NewLine &
                      "      Nombre = (Nombre - 1)" & Environment.NewLine &
                      "  WHERE NumeroTravailFin='0000';" & Environment.NewLine & Environment.NewLine &
                      "END")

      ' Queued last so the table is filled as soon as it exists. After the loop, the procedure
      ' deletes every row whose start and end both end in '0000'. Then, on rows whose end ends in
      ' '0000', it moves the end down by one, sets the end's four digits to '9999' and lowers
      ' Nombre by one. Example: 6770559995 to 6770560000 with Nombre 6 becomes an end of
      ' 6770559999 with Nombre 5. A start ending in '0000' is left unchanged by both steps.
      Enqueue("EXEC stats.sp_ChercheTrancheN98Disponible;")


    End Sub

    ''' <summary>
    ''' All five views use SCHEMABINDING, so SQL Server refuses to drop an object that a
    ''' schema-bound view still references. The drops therefore remove the views that read others
    ''' first. The creates run in the reverse order: V_ELEVEURS_ACTIF, then the ovine/caprine and
    ''' pig views built on it, then V_MVT_ELEVEUR_BOVIN_ACTIF, then the gds view built on that.
    ''' </summary>
    Private Sub Maj_Vues_CheptelsActifs()

      ' Recreated from V_ELEVEURS_ACTIF rows that have a pig start date, left-joined to
      ' V_ENTITE_GLOBAL entities with Espece 'P' and no TDFinPr, and then to ede.PORC_INFO on both
      ' entity keys. The filter TDFinRa IS NULL applies after the left join, so it also keeps
      ' herds with no matching entity, whose entity columns are all NULL. A herd with several
      ' matching entities yields one row per entity.
      EnqueueDropView("belterex.V_ELEVEURS_PORCINS_ACTIFS", True)
      ' Recreated from V_ELEVEURS_ACTIF rows where the ovine or caprine start date is set. These
      ' are left-joined to IND assignments without TDFinAff on both herd keys, then to ede.OC_INFO
      ' on the indicative keys. Herds with no open assignment still appear with NULL assignment
      ' columns, and herds with several open assignments appear once per assignment.
      EnqueueDropView("belterex.V_ELEVEURS_OC_ACTIFS", True)
      ' Dropped after the two views above because they reference it. It is recreated from PRD rows
      ' without TDFinPr and with TypExp '10', joined to CHS on Cheptel, with one herd excluded by
      ' number. PIVOT takes MAX(TDDebPr) for each of the codes B, O, C, P and V, giving one row
      ' per CpCheptel/Cheptel with a NULL date for any species not in production. Species codes
      ' outside those five are dropped, and Departement is the first two characters of Cheptel.
      EnqueueDropView("belterex.V_ELEVEURS_ACTIF", True)
      ' Dropped before V_MVT_ELEVEUR_BOVIN_ACTIF because it reads that view. It is recreated as an
      ' inner join of that view to ADR on Cheptel. A herd appears only if it has both open
      ' movements and an ADR row, and appears once per matching ADR row, carrying the contact
      ' fields and NbBovin.
      EnqueueDropView("[gds].[ELEVEURS_BOVINS_EFFECTIF]", True)
      ' Dropped last of its pair, once the gds view no longer binds to it. It is recreated as a
      ' count of MVT rows without TDSortie, grouped by Cheptel. Departement can be selected
      ' ungrouped because it is derived only from Cheptel. A herd with no open movement has no row
      ' here, so it also drops out of the gds view.
      EnqueueDropView("belterex.V_MVT_ELEVEUR_BOVIN_ACTIF", True)

      'VUE ELEVEURS ACTIFS
      EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_ACTIF" & Environment.NewLine &
            "WITH SCHEMABINDING" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "  SELECT Departement," & Environment.NewLine &
            "         CpCheptel," & Environment.NewLine &
            "         Cheptel," & Environment.NewLine &
            "         [B] AS TDDebPrBovin," & Environment.NewLine &
            "         [O] AS TDDebPrOvin," & Environment.NewLine &
            "         [C] AS TDDebPrCaprin," & Environment.NewLine &
            "         [P] AS TDDebPrPorcin," & Environment.NewLine &
            "         [V] AS TDDebPrVolaille" & Environment.NewLine &
            "  FROM" & Environment.NewLine &
            "    (SELECT" & Environment.NewLine &
            "     belterex.PRD.CpCheptel," & Environment.NewLine &
            "     belterex.PRD.Cheptel," & Environment.NewLine &
            "     belterex.PRD.Espece," & Environment.NewLine &
            "     belterex.PRD.TDDebPr," & Environment.NewLine &
            "     belterex.PRD.TDFinPr," & Environment.NewLine &
            "     LEFT(belterex.PRD.Cheptel,2) AS Departement" & Environment.NewLine &
            "     FROM belterex.PRD" & Environment.NewLine &
            "     INNER JOIN belterex.CHS" & Environment.NewLine &
            "     ON belterex.PRD.Cheptel = belterex.CHS.Cheptel" & Environment.NewLine &
            "     WHERE ((TDFinPr Is NULL) AND (TypExp = '10') AND (belterex.PRD.Cheptel<>'67447999'))" & Environment.NewLine &
            "    ) AS Production" & Environment.NewLine &
            "  PIVOT (MAX(TDDebPr) FOR Espece IN ([B], [O], [C], [P], [V])) AS Pvt;")

      'VUE ELEVEURS OVIN/CAPRIN ACTIF
      EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_OC_ACTIFS" & Environment.NewLine &
            "WITH SCHEMABINDING" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "SELECT ProdOC.Departement," & Environment.NewLine &
            "       ProdOC.CpCheptel," & Environment.NewLine &
            "       ProdOC.Cheptel," & Environment.NewLine &
            "       ProdOC.TDDebPrOvin," & Environment.NewLine &
            "       ProdOC.TDDebPrCaprin," & Environment.NewLine &
            "       IndMarqOC.CpIndic," & Environment.NewLine &
            "       IndMarqOC.Indic," & Environment.NewLine &
            "       IndMarqOC.TDDebAff," & Environment.NewLine &
            "       IndMarqOC.TDFinAff," & Environment.NewLine &
            "       Info.BcDefType" & Environment.NewLine &
            "FROM (SELECT CpCheptel," & Environment.NewLine &
            "             Cheptel," & Environment.NewLine &
            "             TDDebPrOvin," & Environment.NewLine &
            "             TDDebPrCaprin," & Environment.NewLine &
            "             Departement" & Environment.NewLine &
            "      FROM  belterex.V_ELEVEURS_ACTIF" & Environment.NewLine &
            "      WHERE (TDDebPrOvin IS NOT NULL)" & Environment.NewLine &
            "         OR (TDDebPrCaprin IS NOT NULL)" & Environment.NewLine &
            "     ) AS ProdOC" & Environment.NewLine &
            "LEFT OUTER JOIN" & Environment.NewLine &
            "     (SELECT CpCheptel," & Environment.NewLine &
            "             Cheptel," & Environment.NewLine &
            "             CpIndic," & Environment.NewLine &
            "             Indic," & Environment.NewLine &
            "             TDDebAff," & Environment.NewLine &
            "             TDFinAff" & Environment.NewLine &
            "      FROM belterex.IND" & Environment.NewLine &
            "      WHERE (TDFinAff IS NULL)" & Environment.NewLine &
            "     ) AS IndMarqOC" & Environment.NewLine &
            "ON ProdOC.CpCheptel = IndMarqOC.CpCheptel AND ProdOC.Cheptel = IndMarqOC.Cheptel LEFT OUTER JOIN ede.OC_INFO AS Info ON IndMarqOC.CpIndic = Info.CpIndicatif AND IndMarqOC.Indic = Info.NumIndicatif;")

      'VUE - LES CHEPTELS PORCS ACTIFS
      EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_PORCINS_ACTIFS" & Environment.NewLine &
            "WITH SCHEMABINDING AS" & Environment.NewLine &
            "SELECT belterex.V_ELEVEURS_ACTIF.Departement," & Environment.NewLine &
            "       belterex.V_ELEVEURS_ACTIF.CpCheptel," & Environment.NewLine &
            "       belterex.V_ELEVEURS_ACTIF.Cheptel," & Environment.NewLine &
            "       belterex.V_ELEVEURS_ACTIF.TDDebPrPorcin," & Environment.NewLine &
            "       EntitePorcActives.Espece," & Environment.NewLine &
            "       EntitePorcActives.TDDebPr," & Environment.NewLine &
            "       EntitePorcActives.TDFinPr," & Environment.NewLine &
            "       EntitePorcActives.CpEntite," & Environment.NewLine &
            "       EntitePorcActives.Entite," & Environment.NewLine &
            "       EntitePorcActives.TDDebRa," & Environment.NewLine &
            "       EntitePorcActives.TDFinRa," & Environment.NewLine &
            "       EntitePorcActives.NomEntite," & Environment.NewLine &
            "       EntitePorcActives.Capacite," & Environment.NewLine &
            "       EntitePorcActives.Adresse1," & Environment.NewLine &
            "       EntitePorcActives.Adresse2," & Environment.NewLine &
            "       EntitePorcActives.CPostal," & Environment.NewLine &
            "       EntitePorcActives.Commune," & Environment.NewLine &
            "       EntitePorcActives.NomCommune," & Environment.NewLine &
            "       EntitePorcActives.EspeceElem," & Environment.NewLine &
            "       EntitePorcActives.TDDebPrd," & Environment.NewLine &
            "       EntitePorcActives.TDFinPrd," & Environment.NewLine &
            "       EntitePorcActives.CodeFil," & Environment.NewLine &
            "       EntitePorcActives.ModeElv," & Environment.NewLine &
            "       ede.PORC_INFO.AdhCOPVIAL" & Environment.NewLine &
            "FROM belterex.V_ELEVEURS_ACTIF" & Environment.NewLine &
            "LEFT OUTER JOIN" & Environment.NewLine &
            "     (SELECT CpCheptel," & Environment.NewLine &
            "             Cheptel," & Environment.NewLine &
            "             Espece," & Environment.NewLine &
            "             TDDebPr," & Environment.NewLine &
            "             TDFinPr," & Environment.NewLine &
            "             CpEntite," & Environment.NewLine &
            "             Entite," & Environment.NewLine &
            "             TDDebRa," & Environment.NewLine &
            "             TDFinRa," & Environment.NewLine &
            "             NomEntite," & Environment.NewLine &
            "             Capacite," & Environment.NewLine &
            "             Adresse1," & Environment.NewLine &
            "             Adresse2," & Environment.NewLine &
            "             CPostal," & Environment.NewLine &
            "             Commune," & Environment.NewLine &
            "             NomCommune," & Environment.NewLine &
            "             EspeceElem," & Environment.NewLine &
            "             TDDebPrd," & Environment.NewLine &
            "             TDFinPrd," & Environment.NewLine &
            "             CodeFil," & Environment.NewLine &
            "             ModeElv" & Environment.NewLine &
            "      FROM belterex.V_ENTITE_GLOBAL" & Environment.NewLine &
            "      WHERE (Espece = 'P') AND (TDFinPr IS NULL)" & Environment.NewLine &
            "     ) AS EntitePorcActives" & Environment.NewLine &
            "ON belterex.V_ELEVEURS_ACTIF.Cheptel = EntitePorcActives.Cheptel" & Environment.NewLine &
            "   AND belterex.V_ELEVEURS_ACTIF.CpCheptel = EntitePorcActives.CpCheptel LEFT OUTER JOIN ede.PORC_INFO ON EntitePorcActives.Entite = ede.PORC_INFO.Entite" & Environment.NewLine &
            "   AND EntitePorcActives.CpEntite = ede.PORC_INFO.CpEntite WHERE ((belterex.V_ELEVEURS_ACTIF.TDDebPrPorcin IS NOT NULL)" & Environment.NewLine &
            "      AND ((EntitePorcActives.TDFinRa IS NULL)));")

      'VUE NOMBRE BOVIN ELEVEUR ACTIF
      EnqueueWithInfo("CREATE VIEW belterex.V_MVT_ELEVEUR_BOVIN_ACTIF" & Environment.NewLine &
            "WITH SCHEMABINDING AS" & Environment.NewLine &
            "SELECT LEFT(Cheptel,2) AS Departement," & Environment.NewLine &
            "       Cheptel," & Environment.NewLine &
            "       COUNT(*) AS NbBovin" & Environment.NewLine &
            "FROM belterex.MVT" & Environment.NewLine &
            "WHERE (TDSortie IS NULL)" & Environment.NewLine &
            "GROUP BY Cheptel")

      'VUE ELEVEURS BOVINS EFFECTIF
      EnqueueWithInfo("CREATE VIEW [gds].[ELEVEURS_BOVINS_EFFECTIF]" & Environment.NewLine &
            "WITH SCHEMABINDING AS" & Environment.NewLine &
            "SELECT belterex.ADR.Departement," & Environment.NewLine &
            "       belterex.ADR.CpCheptel," & Environment.NewLine &
            "       belterex.ADR.Cheptel," & Environment.NewLine &
            "       belterex.ADR.Civil," & Environment.NewLine &
            "       belterex.ADR.Nom," & Environment.NewLine &
            "       belterex.ADR.Adresse," & Environment.NewLine &
            "       belterex.ADR.Adresse2," & Environment.NewLine &
            "       belterex.ADR.CPostal," & Environment.NewLine &
            "       belterex.ADR.Commune," & Environment.NewLine &
            "       belterex.ADR.Tel1," & Environment.NewLine &
            "       belterex.ADR.Tel2," & Environment.NewLine &
            "       belterex.ADR.Fax," & Environment.NewLine &
            "       belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.NbBovin" & Environment.NewLine &
            "FROM   belterex.V_MVT_ELEVEUR_BOVIN_ACTIF" & Environment.NewLine &
            "INNER JOIN belterex.ADR" & Environment.NewLine &
            "ON belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel = belterex.ADR.Cheptel")

    End Sub

  End Class

End Namespace
