' Schema update that adds a two-character Departement column to the loop tables and makes the
' stored procedures and views that read or load them match on it. FillSqlCommands is the only
' entry point: it calls four private steps that queue SQL text through the base updater's Enqueue
' helpers, and the base class runs them. The order of the queued commands matters. Columns must
' exist and be filled before keys, indexes, schema-bound views and procedures that name
' Departement are queued. The statistics procedures are redefined last.
Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Holds no state of its own. Every command is queued into the base updater, so a new statement
    ''' must go through an Enqueue helper inside one of the four steps below.
    ''' </summary>
    Friend NotInheritable Class Version0007To0008Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Passes a new data worker, a new checker and the version pair 7 and 8 to the base
        ''' updater. The pair matches the class name, so keep both in step if this class is renamed
        ''' or copied.
        ''' </summary>
        Public Sub New()
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker, 7, 8)
        End Sub

        ''' <summary>
        ''' The table step must stay first, because the procedures and the WITH SCHEMABINDING views
        ''' queued later refer to the Departement column it creates. The view step runs before the
        ''' statistics procedures, which read V_STOCK_N98_DISPO.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            Maj_Tables_BOUCLES()
            Maj_ProcLoad_Boucles()
            Maj_Vues_Boucles()
            Maj_Proc_StatsBoucles()
        End Sub

        ''' <summary>
        ''' Modifie les tables BOUCLES pour intégrer la notion de département
        ''' </summary>
        Private Sub Maj_Tables_BOUCLES()
            ' Each table gets the same three statements in the same order. The column is added as
            ' NULL, every existing row is set to '67', and only then is it made NOT NULL. Adding a
            ' NOT NULL column with no default to a table that already has rows would fail, and so
            ' would tightening the column before the backfill.
            Enqueue("ALTER TABLE [belterex].[SKB] ADD [Departement] varchar(2) NULL")
            Enqueue("UPDATE belterex.SKB SET Departement='67'")
            Enqueue("ALTER TABLE [belterex].[SKB] ALTER COLUMN [Departement] varchar(2) NOT NULL")
            ' A plain index on Departement alone. The last argument selects the kind of index
            ' created by the base helper.
            EnqueueCreateIndex("belterex.SKB", "SKB_idx12", "[Departement]", "INDEX")

            Enqueue("ALTER TABLE [belterex].[LCM] ADD [Departement] varchar(2) NULL")
            Enqueue("UPDATE belterex.LCM SET Departement='67'")
            Enqueue("ALTER TABLE [belterex].[LCM] ALTER COLUMN [Departement] varchar(2) NOT NULL")
            ' LC_idx is dropped and rebuilt as a clustered index on NuCom plus Departement. This
            ' matches the two-column key that CMO gets below and the LCM-to-CMO join in
            ' sp_Calcul_Etat_Stock_N98.
            EnqueueDropIndex("belterex.LCM", "LC_idx", True)
            ' The index is placed on the BELTEREX filegroup, which must already exist in the target
            ' database.
            Enqueue("CREATE CLUSTERED INDEX [LC_idx] ON [belterex].[LCM] ([NuCom], [Departement]) WITH (PAD_INDEX = OFF, DROP_EXISTING = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [BELTEREX]")

            Enqueue("ALTER TABLE [belterex].[COF] ADD [Departement] varchar(2) NULL")
            Enqueue("UPDATE belterex.COF SET Departement='67'")
            Enqueue("ALTER TABLE [belterex].[COF] ALTER COLUMN [Departement] varchar(2) NOT NULL")
            EnqueueCreateIndex("belterex.COF", "COF_idx", "[Departement]", "INDEX")

            Enqueue("ALTER TABLE [belterex].[CMO] ADD [Departement] varchar(2) NULL")
            Enqueue("UPDATE belterex.CMO SET Departement='67'")
            Enqueue("ALTER TABLE [belterex].[CMO] ALTER COLUMN [Departement] varchar(2) NOT NULL")
            ' The primary key must be dropped before it can be recreated with a different column
            ' list. After this, the same NuCom may appear once per Departement value, so every
            ' join to CMO on NuCom also has to match Departement.
            EnqueueDropPrimaryKey("belterex.CMO", "CMO_pk", True)
            ' The key is recreated on the BELTEREX filegroup, as LC_idx is. That filegroup must
            ' exist in the target database.
            EnqueueCreatePrimaryKey("belterex.CMO", "CMO_pk", "[NuCom], [Departement]", "BELTEREX")

            ' The statistics table gets the same treatment, so rows written by
            ' sp_recalc_stat_boucles can carry a department. Existing rows are truncated on the
            ' next recalculation anyway.
            Enqueue("ALTER TABLE [stats].[TenueBoucles] ADD [Departement] varchar(2) NULL")
            Enqueue("UPDATE stats.TenueBoucles SET Departement='67'")
            Enqueue("ALTER TABLE [stats].[TenueBoucles] ALTER COLUMN [Departement] varchar(2) NOT NULL")
            EnqueueCreateIndex("stats.TenueBoucles", "TenueBoucles_idx", "[Departement]", "INDEX")
        End Sub

        Private Sub Maj_ProcLoad_Boucles()
            ' The date parameters arrive as varchar(10) and are converted with style 102, which
            ' expects yyyy.mm.dd text. A NULL @CodPreta is stored as 0 rather than NULL.
            EnqueueWithInfo(
"ALTER PROCEDURE belterex.sp_SPTBCH_V_CMO
       @CodPreta bit,
       @TDaEnvBonCom varchar(10),
       @TDaLiv varchar(10),
       @TDaSaiBonCom varchar(10),
       @TDaPreta varchar(10),
       @NuComFab int,
       @NuEnt varchar(8),
       @NuMoe varchar(8),
       @NuCom int,
       @Departement varchar(2)
AS
BEGIN

     IF (@CodPreta is null) SET @CodPreta=0;

     INSERT INTO belterex.CMO
         (CodPreta,
          TDaEnvBonCom,
          TDaLiv,
          TDaSaiBonCom,
          TDaPreta,
          NuComFab,
          NuEnt,
          NuMoe,
          NuCom,
          Departement)
     VALUES
         (@CodPreta,
          CONVERT(datetime, @TDaEnvBonCom, 102),
          CONVERT(datetime, @TDaLiv, 102),
          CONVERT(datetime, @TDaSaiBonCom, 102),
          CONVERT(datetime, @TDaPreta, 102),
          @NuComFab,
          @NuEnt,
          @NuMoe,
          @NuCom,
          @Departement);

END")
            ' Same pattern as the CMO loader. The two date strings use style 102, and the
            ' department is stored as given.
            EnqueueWithInfo(
"ALTER PROCEDURE belterex.sp_SPTBCH_V_COF
       @NuComFab int,
       @TDaLiv varchar(10),
       @NuCahCharg varchar(10),
       @TDaEnvAuFab varchar(10),
       @Departement varchar(2)
AS
BEGIN

     INSERT INTO belterex.COF
         (NuComFab,
          TDaLiv,
          NuCahCharg,
          TDaEnvAuFab,
          Departement)
     VALUES
         (@NuComFab,
          CONVERT(datetime, @TDaLiv, 102),
          @NuCahCharg,
          CONVERT(datetime, @TDaEnvAuFab, 102),
          @Departement);

END")
            ' LCM has no date columns, so all values, including @Departement, are inserted
            ' unchanged.
            EnqueueWithInfo(
"ALTER PROCEDURE belterex.sp_SPTBCH_V_LCM
       @NuDebTran varchar(12),
       @NuFinTran varchar(12),
       @NbCom int,
       @NbPreta int,
       @TypPinc varchar(2),
       @TypPoin varchar(2),
       @TypLigCom char(1),
       @NuCom int,
       @Departement varchar(2)
AS
BEGIN

     INSERT INTO belterex.LCM
         (NuDebTran,
          NuFinTran,
          NbCom,
          NbPreta,
          TypPinc,
          TypPoin,
          TypLigCom,
          NuCom,
          Departement)
     VALUES
         (@NuDebTran,
          @NuFinTran,
          @NbCom,
          @NbPreta,
          @TypPinc,
          @TypPoin,
          @TypLigCom,
          @NuCom,
          @Departement)
END")
            ' Four of the SKB columns are converted from style 102 date text. @Departement feeds
            ' the column that sp_recalc_stat_boucles later filters on.
            EnqueueWithInfo(
"ALTER PROCEDURE belterex.sp_SPTBCH_V_SKB
       @CodUtil char(1),
       @TDaUtil char(10),
       @NuCom int,
       @NuCompRendu int,
       @NuEnt char(8),
       @TypeBou char(1),
       @Cheptel char(8),
       @CpBovin varchar(2),
       @Bovin varchar(12),
       @NuSerie varchar(8),
       @NuTrav varchar(4),
       @CodReb char(1),
       @TDComm varchar(10),
       @TDLivr varchar(10),
       @TDRetour varchar(10),
       @NuComFab char(6),
       @Departement varchar(2)
AS
BEGIN

     INSERT INTO belterex.SKB
         (CodUtil,
          TDaUtil,
          NuCom,
          NuCompRendu,
          NuEnt,
          TypeBou,
          Cheptel,
          CpBovin,
          Bovin,
          NuSerie,
          NuTrav,
          CodReb,
          TDComm,
          TDLivr,
          TDRetour,
          NuComFab,
          Departement)
     VALUES
         (@CodUtil,
          CONVERT(datetime, @TDaUtil, 102),
          @NuCom,
          @NuCompRendu,
          @NuEnt,
          @TypeBou,
          @Cheptel,
          @CpBovin,
          @Bovin,
          @NuSerie,
          @NuTrav,
          @CodReb,
          CONVERT(datetime, @TDComm, 102),
          CONVERT(datetime, @TDLivr, 102),
          CONVERT(datetime, @TDRetour, 102),
          @NuComFab,
          @Departement);

END")
            ' The statements depend on their order. TDAttribution is set first from TDaUtil or
            ' TDLivr, covering the same CodUtil cases that V_STOCK_N98_DISPO selects. Next,
            ' Fabriquant is set from the NuCahCharg patterns through a CMO join on NuCom and
            ' Departement. The Bovin range updates then overwrite any matching rows, and copying
            ' onto TypeBou 7 and 8 rows comes last so they receive the final value. If several
            ' type-4 rows share a Bovin, the UPDATE FROM takes one of them without a defined
            ' choice.
            EnqueueWithInfo(
"ALTER PROCEDURE belterex.sp_SPTBAF_V_SKB
AS
BEGIN

  UPDATE belterex.SKB
  SET belterex.SKB.TDAttribution = belterex.skb.TDaUtil
  WHERE ((belterex.SKB.TypeBou='4') AND (belterex.skb.CodUtil='5'));

  UPDATE belterex.SKB
  SET belterex.SKB.TDAttribution = belterex.SKB.TDLivr
  WHERE ((belterex.SKB.TypeBou='4') AND (belterex.skb.CodUtil is null));

  /* BELTEREX - Mise à jour du fabriquant sur chaque ligne SKB de N98 commandé */
  UPDATE belterex.SKB
  SET belterex.SKB.Fabriquant = 'A'
  FROM ((belterex.CMO INNER JOIN belterex.SKB ON ((belterex.CMO.NuCom = belterex.SKB.NuCom) AND (belterex.CMO.Departement = belterex.SKB.Departement)))
         INNER JOIN belterex.COF ON belterex.CMO.NuComFab = belterex.COF.NuComFab)
  WHERE (((belterex.COF.NuCahCharg Like '%EDA%') OR (belterex.COF.NuCahCharg Like '%GDA%')) AND (belterex.SKB.TypeBou=4));

  UPDATE belterex.SKB
  SET belterex.SKB.Fabriquant = 'R'
  FROM ((belterex.CMO INNER JOIN belterex.SKB ON ((belterex.CMO.NuCom = belterex.SKB.NuCom) AND (belterex.CMO.Departement = belterex.SKB.Departement)))
         INNER JOIN belterex.COF ON belterex.CMO.NuComFab = belterex.COF.NuComFab)
  WHERE (((belterex.COF.NuCahCharg Like '%EDD%') OR (belterex.COF.NuCahCharg Like '%GDD%')) AND (belterex.SKB.TypeBou=4));

  /* Ancien Système 67 - Mise à jour du fabriquant sur chaque ligne SKB de N98 commandé */
  UPDATE belterex.SKB
  SET belterex.SKB.Fabriquant = 'A'
  WHERE ((belterex.SKB.Bovin BETWEEN '6770500001' And '6770549999') AND (belterex.SKB.TypeBou=4));

  UPDATE belterex.SKB
  SET belterex.SKB.Fabriquant = 'R'
  WHERE ((belterex.SKB.Bovin BETWEEN '6770085501' And '6770272500') AND (belterex.SKB.TypeBou=4));

  UPDATE belterex.SKB
  SET belterex.SKB.Fabriquant = 'R'
  WHERE ((belterex.SKB.Bovin BETWEEN '6770300001' And '6770309999') AND (belterex.SKB.TypeBou=4));

  /* Codage fabriquant des R2 comme la N98 de départ */
  UPDATE REBOUC
  SET REBOUC.Fabriquant = belterex.SKB.Fabriquant
  FROM belterex.SKB INNER JOIN belterex.SKB AS REBOUC ON belterex.SKB.Bovin = REBOUC.Bovin
  WHERE ((REBOUC.TypeBou=8) AND (belterex.SKB.TypeBou=4)) OR ((REBOUC.TypeBou=7) AND (belterex.SKB.TypeBou=4));

END")
            ' NuComFab is copied onto SKB before the three statistics procedures run, so they see
            ' current command numbers. The join matches both NuCom and Departement, because CMO is
            ' keyed on that pair.
            EnqueueWithInfo(
"ALTER PROCEDURE belterex.sp_SPGLAF_StatBoucles
AS
BEGIN

  -- Mise à jour de la colonne n° Commande Fabricant
  UPDATE belterex.SKB SET belterex.SKB.NuComFab=belterex.CMO.NuComFab
  FROM belterex.SKB INNER JOIN belterex.CMO ON ((belterex.CMO.NuCom = belterex.SKB.NuCom) AND (belterex.CMO.Departement = belterex.SKB.Departement));

  -- Recalcul des statistiques de tenue
  EXEC stats.sp_recalc_stat_boucles;

  -- Rechargement des Etats de Stock N98
  EXEC stats.sp_Calcul_Etat_Stock_N98;

  -- Recherche des tranches libres
  EXEC stats.sp_ChercheTrancheN98Disponible;

END")
        End Sub

        ''' <summary>
        ''' Both views are WITH SCHEMABINDING and use two-part names, which that option requires.
        ''' They must be altered after Departement exists, and they add it as their last output
        ''' column.
        ''' </summary>
        Private Sub Maj_Vues_Boucles()
            ' Only TypeBou '7' or '8' rows with CodUtil '1' pass the filter. CodeTypeBoucle is
            ' therefore 'R1' for '7' and 'R2' for '8'.
            EnqueueWithInfo(
"ALTER VIEW belterex.V_REBOUCLAGES
WITH SCHEMABINDING
AS
  SELECT CodUtil,
         TDaUtil,
         NuCom,
         NuCompRendu,
         NuEnt,
         TypeBou,
         Cheptel,
         CpBovin,
         Bovin,
         NuSerie,
         NuTrav,
         CodReb,
         TDComm,
         TDLivr,
         TDRetour,
         NuComFab,
         TDAttribution,
         Fabriquant,
         (CASE WHEN [TypeBou]='7' THEN 'R1' ELSE 'R2' END) AS CodeTypeBoucle,
         Departement
  FROM belterex.SKB
  WHERE ((TypeBou='7') OR (TypeBou='8'))
        AND
        (CodUtil='1');")

            ' A row counts as available stock when it has TypeBou '4', a TDLivr value, and CodUtil
            ' either NULL or '5'. The stock procedure counts rows of this view per Cheptel.
            EnqueueWithInfo(
"ALTER VIEW belterex.V_STOCK_N98_DISPO
WITH SCHEMABINDING
AS
SELECT CodUtil,
       TDaUtil,
       NuCom,
       NuCompRendu,
       NuEnt,
       TypeBou,
       Cheptel,
       CpBovin,
       Bovin,
       NuSerie,
       NuTrav,
       CodReb,
       TDComm,
       TDLivr,
       TDRetour,
       NuComFab,
       TDAttribution,
       Fabriquant,
       Departement
FROM   belterex.SKB
WHERE  ((TypeBou = '4') AND (TDLivr IS NOT NULL) AND (CodUtil IS NULL))
       OR
       ((TypeBou = '4') AND (TDLivr IS NOT NULL) AND (CodUtil = '5'));")

        End Sub

        ''' <summary>
        ''' Redefines the stock-state procedure, then clears a leftover work table, then redefines
        ''' the loop-holding statistics procedure.
        ''' </summary>
        Private Sub Maj_Proc_StatsBoucles()
            ' The reference dates are the latest MVT.TDNais and SKB.TDaUtil in the data, not the
            ' current clock, so the one-year and two-year windows follow the loaded data. Each
            ' metric is set by a join-update, which skips herds absent from the subquery; the
            ' update after each one turns those NULLs into 0. The rate is computed only where
            ' births are above zero, to avoid dividing by zero, and stays NULL otherwise. For
            ' example, StockTotal 30 with 40 births gives 30/40*100 = 75.00. decimal(7,2) holds at
            ' most 99999.99, so larger counts make the conversion fail.
            EnqueueWithInfo(
"ALTER PROCEDURE stats.sp_Calcul_Etat_Stock_N98
AS
BEGIN

     -- Cette procédure recharge les données concernant l'état du stock de N98 par éleveur
     -- Table : stats.ETAT_STOCK_N98

     /* Utilise les tables
                - belterex.MVT
                - belterex.SKB
                - belterex.LCM
                - belterex.CMO
     */



     -- Recherche de la date de copie du fichier MVT
     DECLARE @DtFicMVT datetime;
     SELECT @DtFicMVT = (SELECT Max(belterex.MVT.TDNais) AS MaxDeTDNais
                         FROM belterex.MVT);

     -- Recherche de la date de copie du fichier SKB
     DECLARE @DtFicSKB datetime;
     SELECT @DtFicSKB = (SELECT Max(belterex.SKB.TDaUtil) AS MaxDeTDaUtil
                         FROM belterex.SKB);

     -- Vidage de la TABLE
     TRUNCATE TABLE stats.ETAT_STOCK_N98;

     -- Chargement de tous les éleveurs bovins
     INSERT INTO stats.ETAT_STOCK_N98 (Cheptel, NbTotalBovins, DtMajMVT, DtMajSKB)
     SELECT belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel,
            belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.NbBovin,
            @DtFicMVT AS DtMajMVT,
            @DtFicSKB AS DtMajSKB
     FROM belterex.V_MVT_ELEVEUR_BOVIN_ACTIF;

     -- Chargement du nombre de naissances des 12 derniers mois
     UPDATE stats.ETAT_STOCK_N98
     SET stats.ETAT_STOCK_N98.NbNaissances12mois = Naissances12mois.NbNaissances
     FROM
       (SELECT belterex.MVT.Cheptel,
               Count(belterex.MVT.Bovin) AS NbNaissances
        FROM belterex.MVT
        WHERE ((belterex.MVT.TDNais>=DATEADD(year,-1,@DtFicMVT))
           AND (belterex.MVT.CauseE='N')
           AND (belterex.MVT.Bovin Not Like '6769%'))
        GROUP BY belterex.MVT.Cheptel
       ) AS Naissances12mois
       INNER JOIN stats.ETAT_STOCK_N98
       ON Naissances12mois.Cheptel = stats.ETAT_STOCK_N98.Cheptel;

     UPDATE stats.ETAT_STOCK_N98
     SET stats.ETAT_STOCK_N98.NbNaissances12mois = 0
     WHERE stats.ETAT_STOCK_N98.NbNaissances12mois IS NULL;

     -- Chargement du nombre de femelles de plus de 12 mois
     UPDATE stats.ETAT_STOCK_N98
     SET stats.ETAT_STOCK_N98.NbFemellesPlus1an = FemellesPlus1an.NbFemelles
     FROM
       (SELECT belterex.MVT.Cheptel, Count(belterex.MVT.Bovin) AS NbFemelles
        FROM belterex.MVT
        WHERE ((belterex.MVT.Sexe='2')
           AND (belterex.MVT.TDNais<DateAdd(year,-1,@DtFicMVT))
           AND (belterex.MVT.TDsortie Is Null))
        GROUP BY belterex.MVT.Cheptel
       ) AS FemellesPlus1an
       INNER JOIN stats.ETAT_STOCK_N98
       ON FemellesPlus1an.Cheptel = stats.ETAT_STOCK_N98.Cheptel;

     UPDATE stats.ETAT_STOCK_N98
     SET stats.ETAT_STOCK_N98.NbFemellesPlus1an = 0
     WHERE stats.ETAT_STOCK_N98.NbFemellesPlus1an IS NULL;

     -- Chargement du stock actuel de boucles
     UPDATE stats.ETAT_STOCK_N98
     SET stats.ETAT_STOCK_N98.StockActuel = Stock.NbN98
     FROM
       (SELECT belterex.V_STOCK_N98_DISPO.Cheptel,
               Count(belterex.V_STOCK_N98_DISPO.Bovin) AS NbN98
        FROM belterex.V_STOCK_N98_DISPO
        GROUP BY belterex.V_STOCK_N98_DISPO.Cheptel
       ) AS Stock
       INNER JOIN stats.ETAT_STOCK_N98
       ON Stock.Cheptel = stats.ETAT_STOCK_N98.Cheptel;

     UPDATE stats.ETAT_STOCK_N98
     SET stats.ETAT_STOCK_N98.StockActuel = 0
     WHERE stats.ETAT_STOCK_N98.StockActuel IS NULL;

     -- Chargement du stock de boucles en commande
     UPDATE stats.ETAT_STOCK_N98
     SET stats.ETAT_STOCK_N98.StockEnCommande = StockCommande.NbN98Commande
     FROM
       (SELECT belterex.CMO.NuEnt AS Cheptel,
               Sum(belterex.LCM.NbCom) AS NbN98Commande
        FROM belterex.LCM
        INNER JOIN belterex.CMO ON ((belterex.LCM.NuCom = belterex.CMO.NuCom) AND (belterex.LCM.Departement = belterex.CMO.Departement))
        WHERE ((belterex.LCM.TypLigCom='4')
           AND (belterex.CMO.TDaLiv Is Null))
        GROUP BY belterex.CMO.NuEnt
       ) AS StockCommande
       INNER JOIN stats.ETAT_STOCK_N98
       ON StockCommande.Cheptel = stats.ETAT_STOCK_N98.Cheptel;

     UPDATE stats.ETAT_STOCK_N98
     SET stats.ETAT_STOCK_N98.StockEnCommande = 0
     WHERE stats.ETAT_STOCK_N98.StockEnCommande IS NULL;

     -- Chargement du stock N-2 de boucles
     UPDATE stats.ETAT_STOCK_N98
     SET stats.ETAT_STOCK_N98.StockPlus2ans = StockPlus2ans.NbN98Plus2ans
     FROM
       (SELECT belterex.V_STOCK_N98_DISPO.Cheptel,
               Count(belterex.V_STOCK_N98_DISPO.Bovin) AS NbN98Plus2ans
        FROM belterex.V_STOCK_N98_DISPO
        WHERE belterex.V_STOCK_N98_DISPO.TDAttribution<=DATEADD(year,-2,@DtFicSKB)
        GROUP BY belterex.V_STOCK_N98_DISPO.Cheptel
       ) AS StockPlus2ans
       INNER JOIN stats.ETAT_STOCK_N98
       ON StockPlus2ans.Cheptel = stats.ETAT_STOCK_N98.Cheptel;

     UPDATE stats.ETAT_STOCK_N98
     SET stats.ETAT_STOCK_N98.StockPlus2ans = 0
     WHERE stats.ETAT_STOCK_N98.StockPlus2ans IS NULL;

     -- Calcul du nombre total de boucles disponibles (actuel + en commande)
     UPDATE stats.ETAT_STOCK_N98
     SET stats.ETAT_STOCK_N98.StockTotal = stats.ETAT_STOCK_N98.StockActuel + stats.ETAT_STOCK_N98.StockEnCommande;

     -- Calcul du nombre total de boucles disponibles (actuel + en commande)
     UPDATE stats.ETAT_STOCK_N98
     SET stats.ETAT_STOCK_N98.TauxStockRestant =
         ((convert(decimal(7,2), stats.ETAT_STOCK_N98.StockTotal)
         / convert(decimal(7,2), stats.ETAT_STOCK_N98.NbNaissances12mois))*100)
     WHERE stats.ETAT_STOCK_N98.NbNaissances12mois > 0;

END")

            ' Runs as a standalone command before the procedure below is altered, removing any
            ' work table left from an interrupted run. The sysobjects check matches by name and
            ' type 'U' only, not by schema.
            Enqueue(
"            -- Suppression de la table temporaire si jamais elle existe
            IF EXISTS (SELECT name FROM sysobjects
                       WHERE name = 'sp_recalc_stat_boucles_RQ1' AND type = 'U')
            DROP TABLE tmp.sp_recalc_stat_boucles_RQ1;")

            ' The procedure truncates TenueBoucles and then rebuilds it. The outer loop covers
            ' reorder years from 1999 to the current year. The inner loop covers birth years from
            ' 1999 up to that reorder year, so n reorder years give n(n+1)/2 pairs; for n = 10
            ' that is 55 pairs. Each pair rebuilds the work table with SELECT INTO, which fails if
            ' the table already exists, hence the drop at the top of each pass. Only departments
            ' 67 and 68 and makers 'R' and 'A' are counted, and a row is inserted only when either
            ' count is above zero. Rows with any other Departement value never reach the
            ' statistics.
            EnqueueWithInfo(
"ALTER PROCEDURE stats.sp_recalc_stat_boucles
AS
BEGIN

  TRUNCATE TABLE stats.TenueBoucles;

  DECLARE @AnneeNais INT;
  DECLARE @AnneeRebouc INT;
  DECLARE @Fabriquant CHAR(1);
  DECLARE @NbBov INT;
  DECLARE @NbRebouc INT;
  DECLARE @iFab INT;
  DECLARE @iDept INT;
  DECLARE @DtDebAnneeNaiss datetime;
  DECLARE @DtFinAnneeNaiss datetime;
  DECLARE @DtDebAnneeRebouc datetime;
  DECLARE @DtFinAnneeRebouc datetime;


  SELECT @AnneeRebouc=1999;

  WHILE (@AnneeRebouc <= CONVERT(int, year(getdate())))
  BEGIN

       SELECT @AnneeNais=1999;

       WHILE (@AnneeNais <= @AnneeRebouc)
       BEGIN

            -- Suppression de la table temporaire si jamais elle existe
            IF EXISTS (SELECT name FROM sysobjects
                       WHERE name = 'sp_recalc_stat_boucles_RQ1' AND type = 'U')
            DROP TABLE tmp.sp_recalc_stat_boucles_RQ1;

            /* Mise en place des bornes pour les dates */
            SELECT @DtDebAnneeNaiss = CONVERT(datetime, (CONVERT(char(4),@AnneeNais) + '.01.01'), 102);
            SELECT @DtFinAnneeNaiss = CONVERT(datetime, (CONVERT(char(4),@AnneeNais) + '.12.31'), 102);
            SELECT @DtDebAnneeRebouc = CONVERT(datetime, (CONVERT(char(4),@AnneeRebouc) + '.01.01'), 102);
            SELECT @DtFinAnneeRebouc = CONVERT(datetime, (CONVERT(char(4),@AnneeRebouc) + '.12.31'), 102);

            /* Recherche les bovins présents sur la période de rebouclage et étant né à cette année */
            SELECT belterex.SKB.Bovin, belterex.SKB.Fabriquant, belterex.SKB.Departement
            INTO tmp.sp_recalc_stat_boucles_RQ1
            FROM belterex.MVT INNER JOIN belterex.SKB ON belterex.MVT.Bovin = belterex.SKB.Bovin
            WHERE ((belterex.MVT.TDNais between @DtDebAnneeNaiss and @DtFinAnneeNaiss)
            AND (belterex.MVT.TDentree <= @DtFinAnneeRebouc)
            AND (belterex.MVT.TDsortie Is Null)
            AND (belterex.SKB.TypeBou=4))
            OR  ((belterex.MVT.TDNais between @DtDebAnneeNaiss and @DtFinAnneeNaiss)
            AND (belterex.MVT.TDentree <= @DtFinAnneeRebouc)
            AND (belterex.MVT.TDsortie >= @DtDebAnneeRebouc)
            AND (belterex.SKB.TypeBou=4))
            GROUP BY belterex.SKB.Bovin, belterex.SKB.Fabriquant, belterex.SKB.Departement;

            SELECT @iDept = 67;

            WHILE (@iDept <= 68)
            BEGIN

              SELECT @iFab = 0;

              WHILE (@iFab <= 1)
              BEGIN

                 IF (@iFab=0)
                 BEGIN
                      SELECT @Fabriquant = 'R';
                 END

                 IF (@iFab=1)
                 BEGIN
                      SELECT @Fabriquant = 'A';
                 END

                 /* Nb de bovin présents pour un fabriquant et un département */
                 SET @NbBov = (SELECT Count(*)
                 FROM tmp.sp_recalc_stat_boucles_RQ1
                 WHERE tmp.sp_recalc_stat_boucles_RQ1.Fabriquant=@Fabriquant
                   AND tmp.sp_recalc_stat_boucles_RQ1.Departement=CONVERT(varchar(2),@iDept));

                 /* Compte des rebouclages commandés sur @AnneeRebouc pour les bovins né de @AnneeNais de ce fabriquant et ce département */
                 SET @NbRebouc = (SELECT Count(*)
                 FROM belterex.MVT INNER JOIN belterex.SKB ON belterex.MVT.Bovin = belterex.SKB.Bovin
                 WHERE ((belterex.MVT.TDNais between @DtDebAnneeNaiss and @DtFinAnneeNaiss)
                 AND ((belterex.SKB.TypeBou=7) Or (belterex.SKB.TypeBou=8))
                 AND (belterex.SKB.TDComm between @DtDebAnneeRebouc and @DtFinAnneeRebouc))
                 AND (belterex.SKB.Fabriquant=@Fabriquant)
                 AND (belterex.SKB.Departement=CONVERT(varchar(2),@iDept)));

                 IF ((@NbBov>0) OR (@NbRebouc>0))
                 BEGIN

                      /* Memorisation dans stats.TenueBoucle */
                      INSERT INTO stats.TenueBoucles
                        (AnneeNais,
                         AnneeRebouc,
                         Fabriquant,
                         NbBov,
                         NbRebouc,
                         DMAJ,
                         Departement)
                      VALUES
                        (CONVERT(CHAR(4),@AnneeNais),
                         CONVERT(CHAR(4),@AnneeRebouc),
                         @Fabriquant,
                         @NbBov,
                         @NbRebouc,
                         GETDATE(),
                         CONVERT(varchar(2), @iDept));

                 END

                 SELECT @iFab=@iFab + 1;

              END

              SELECT @iDept=@iDept + 1;

            END

            SELECT @AnneeNais=@AnneeNais + 1;

       END

       SELECT @AnneeRebouc=@AnneeRebouc + 1;

  END

END")
        End Sub

    End Class

End Namespace
