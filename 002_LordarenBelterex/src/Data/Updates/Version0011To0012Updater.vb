Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

  ''' <summary>
  ''' Schema update from version 11 to 12: herd-size views, two lookup procedures and the ear-tag
  ''' stock statistics.
  ''' </summary>
  Friend NotInheritable Class Version0011To0012Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' The base BaseSqlServerUpdater gets three things: a worker from
    ''' BelterexDataWorker.NewInstance, a BelterexDataChecker created here, and the pair 11 and 12.
    ''' Each updater instance therefore holds its own checker.
    ''' </summary>
    Public Sub New()
      ' 11 and 12 are the versions this update moves from and to. Keep them in step with the class
      ' name.
      MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 11, 12)
    End Sub

    ''' <summary>
    ''' Order matters. gds.ELEVEURS_BOVINS_EFFECTIF is schema-bound to
    ''' belterex.V_MVT_ELEVEUR_BOVIN_ACTIF, and SQL Server rejects ALTER VIEW on a view that a
    ''' schema-bound view references. So the gds view is dropped first and created again only after
    ''' the ALTER. The altered view adds Departement as the first two characters of Cheptel, so a
    ''' Cheptel of 35123456 gives 35. That column is accepted under GROUP BY because it is computed
    ''' from a grouped column. Only animals with no TDSortie are counted.
    ''' sp_getmax_MVT_DtSortieCheptel groups the single requested farm. It returns no row at all for
    ''' a farm with no MVT rows, and one row with a NULL MaxDtSortie when none of that farm's
    ''' animals has left. The stats procedure must be altered before the last step executes it.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' Supprime la vue sur effectif de bovins éleveur
      EnqueueDropView("gds.ELEVEURS_BOVINS_EFFECTIF", True)
      ' Modification de la vue
      EnqueueWithInfo("ALTER VIEW belterex.V_MVT_ELEVEUR_BOVIN_ACTIF" & Environment.NewLine &
                      "WITH SCHEMABINDING AS" & Environment.NewLine &
                      "SELECT LEFT(Cheptel,2) AS Departement," & Environment.NewLine &
                      "       CpCheptel," & Environment.NewLine &
                      "       Cheptel," & Environment.NewLine &
                      "       COUNT(*) AS NbBovin" & Environment.NewLine &
                      "FROM belterex.MVT" & Environment.NewLine &
                      "WHERE (TDSortie IS NULL)" & Environment.NewLine &
                      "GROUP BY CpCheptel, Cheptel")
      ' Nouvelle vue sur effectif de bovins éleveur
      EnqueueWithInfo("CREATE VIEW gds.ELEVEURS_BOVINS_EFFECTIF" & Environment.NewLine &
                      "WITH SCHEMABINDING AS" & Environment.NewLine &
                      "SELECT a.Departement," & Environment.NewLine &
                      "       a.CpCheptel," & Environment.NewLine &
                      "       a.Cheptel," & Environment.NewLine &
                      "       a.Civil," & Environment.NewLine &
                      "       a.Nom," & Environment.NewLine &
                      "       a.Adresse," & Environment.NewLine &
                      "       a.Adresse2," & Environment.NewLine &
                      "       a.CPostal," & Environment.NewLine &
                      "       a.Commune," & Environment.NewLine &
                      "       a.Tel1," & Environment.NewLine &
                      "       a.Tel2," & Environment.NewLine &
                      "       a.Fax," & Environment.NewLine &
                      "       m.NbBovin" & Environment.NewLine &
                      "FROM   belterex.V_MVT_ELEVEUR_BOVIN_ACTIF m" & Environment.NewLine &
                      "INNER JOIN belterex.ADR a" & Environment.NewLine &
                      "ON ((m.CpCheptel = a.CpCheptel) AND (m.Cheptel = a.Cheptel))")
      ' Création de la procédure de lecture de la vue
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_V_MVT_ELEVEUR_BOVIN_ACTIF" & Environment.NewLine &
                      "       @CpCheptel char(2)," & Environment.NewLine &
                      "       @Cheptel char(8)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "  SELECT *" & Environment.NewLine &
                      "  FROM belterex.V_MVT_ELEVEUR_BOVIN_ACTIF" & Environment.NewLine &
                      "  WHERE ((CpCheptel=@CpCheptel) AND (Cheptel=@Cheptel))" & Environment.NewLine &
                      Environment.NewLine &
                      "END")
      ' Création de la procédure de lecture de la date de sortie maximale de MVT par cheptel
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getmax_MVT_DtSortieCheptel" & Environment.NewLine &
                      "       @CpCheptel char(2)," & Environment.NewLine &
                      "       @Cheptel char(8)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "  SELECT MAX(TDSortie) AS MaxDtSortie" & Environment.NewLine &
                      "  FROM belterex.MVT" & Environment.NewLine &
                      "  WHERE ((CpCheptel=@CpCheptel) AND (Cheptel=@Cheptel))" & Environment.NewLine &
                      "  GROUP BY CpCheptel, Cheptel" & Environment.NewLine &
                      Environment.NewLine &
                      "END")
      ' Modification de la procédure de calcul de l'état du stock de N98
      EnqueueWithInfo("ALTER PROCEDURE stats.sp_Calcul_Etat_Stock_N98" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" &
                      Environment.NewLine &
                      Environment.NewLine &
                      "     -- Cette procédure recharge les données concernant l'état du stock de N98 par éleveur" & Environment.NewLine &
                      "     -- Table : stats.ETAT_STOCK_N98" & Environment.NewLine &
                      Environment.NewLine &
                      "     /* Utilise les tables" & Environment.NewLine &
                      "                - belterex.MVT" & Environment.NewLine &
                      "                - belterex.SKB" & Environment.NewLine &
                      "                - belterex.LCM" & Environment.NewLine &
                      "                - belterex.CMO" & Environment.NewLine &
                      "     */" & Environment.NewLine &
                      Environment.NewLine &
                      Environment.NewLine &
                      Environment.NewLine &
                      "     -- Recherche de la date de copie du fichier MVT" & Environment.NewLine &
                      "     DECLARE @DtFicMVT datetime;" & Environment.NewLine &
                      "     SELECT @DtFicMVT = (SELECT Max(TDNais) AS MaxDeTDNais" & Environment.NewLine &
                      "                         FROM belterex.MVT);" & Environment.NewLine &
                      Environment.NewLine &
                      "     -- Recherche de la date de copie du fichier SKB" & Environment.NewLine &
                      "     DECLARE @DtFicSKB datetime;" & Environment.NewLine &
                      "     SELECT @DtFicSKB = (SELECT Max(TDaUtil) AS MaxDeTDaUtil" & Environment.NewLine &
                      "                         FROM belterex.SKB);" & Environment.NewLine &
                      Environment.NewLine &
                      "     -- Vidage de la TABLE" & Environment.NewLine &
                      "     TRUNCATE TABLE stats.ETAT_STOCK_N98;" & Environment.NewLine &
                      Environment.NewLine &
                      "     -- Chargement de tous les éleveurs connus" & Environment.NewLine &
                      "     INSERT INTO stats.ETAT_STOCK_N98 (Cheptel, NbTotalBovins, DtMajMVT, DtMajSKB)" & Environment.NewLine &
                      "     SELECT c.Cheptel," & Environment.NewLine &
                      "            ISNULL(m.NbBovin, 0) As NbBovins," & Environment.NewLine &
                      "            @DtFicMVT AS DtMajMVT," & Environment.NewLine &
                      "            @DtFicSKB AS DtMajSKB" & Environment.NewLine &
                      "     FROM belterex.CHS c" & Environment.NewLine &
                      "     LEFT JOIN belterex.V_MVT_ELEVEUR_BOVIN_ACTIF m" & Environment.NewLine &
                      "     ON ((c.CpCheptel=m.CpCheptel) AND (c.Cheptel=m.Cheptel));" & Environment.NewLine &
                      Environment.NewLine &
                      "     -- Chargement du nombre de naissances des 12 derniers mois" & Environment.NewLine &
                      "     UPDATE e" & Environment.NewLine &
                      "     SET e.NbNaissances12mois = Naissances12mois.NbNaissances" & Environment.NewLine &
                      "     FROM" & Environment.NewLine &
                      "       (SELECT m.Cheptel," & Environment.NewLine &
                      "               Count(m.Bovin) AS NbNaissances" & Environment.NewLine &
                      "        FROM belterex.MVT m" & Environment.NewLine &
                      "        WHERE ((m.TDNais>=DATEADD(year,-1,@DtFicMVT))" & Environment.NewLine &
                      "           AND (m.CauseE='N')" & Environment.NewLine &
                      "           AND (m.Bovin Not Like '6769%'))" & Environment.NewLine &
                      "        GROUP BY m.Cheptel" & Environment.NewLine &
                      "       ) AS Naissances12mois" & Environment.NewLine &
                      "       INNER JOIN stats.ETAT_STOCK_N98 e" & Environment.NewLine &
                      "       ON Naissances12mois.Cheptel = e.Cheptel;" & Environment.NewLine &
                      Environment.NewLine &
                      "     UPDATE stats.ETAT_STOCK_N98" & Environment.NewLine &
                      "     SET NbNaissances12mois = 0" & Environment.NewLine &
                      "     WHERE NbNaissances12mois IS NULL;" & Environment.NewLine &
                      Environment.NewLine &
                      "     -- Chargement du nombre de femelles de plus de 12 mois" & Environment.NewLine &
                      "     UPDATE e" & Environment.NewLine &
                      "     SET e.NbFemellesPlus1an = FemellesPlus1an.NbFemelles" & Environment.NewLine &
                      "     FROM" & Environment.NewLine &
                      "       (SELECT m.Cheptel, Count(m.Bovin) AS NbFemelles" & Environment.NewLine &
                      "        FROM belterex.MVT m" & Environment.NewLine &
                      "        WHERE ((m.Sexe='2')" & Environment.NewLine &
                      "           AND (m.TDNais<DateAdd(year,-1,@DtFicMVT))" & Environment.NewLine &
                      "           AND (m.TDsortie Is Null))" & Environment.NewLine &
                      "        GROUP BY m.Cheptel" & Environment.NewLine &
                      "       ) AS FemellesPlus1an" & Environment.NewLine &
                      "       INNER JOIN stats.ETAT_STOCK_N98 e" & Environment.NewLine &
                      "       ON FemellesPlus1an.Cheptel = e.Cheptel;" & Environment.NewLine &
                      Environment.NewLine &
                      "     UPDATE stats.ETAT_STOCK_N98" & Environment.NewLine &
                      "     SET NbFemellesPlus1an = 0" & Environment.NewLine &
                      "     WHERE NbFemellesPlus1an IS NULL;" & Environment.NewLine &
                      Environment.NewLine &
                      "     -- Chargement du stock actuel de boucles" & Environment.NewLine &
                      "     UPDATE e" & Environment.NewLine &
                      "     SET e.StockActuel = Stock.NbN98" & Environment.NewLine &
                      "     FROM" & Environment.NewLine &
                      "       (SELECT s.Cheptel," & Environment.NewLine &
                      "               Count(s.Bovin) AS NbN98" & Environment.NewLine &
                      "        FROM belterex.V_STOCK_N98_DISPO s" & Environment.NewLine &
                      "        GROUP BY s.Cheptel" & Environment.NewLine &
                      "       ) AS Stock" & Environment.NewLine &
                      "       INNER JOIN stats.ETAT_STOCK_N98 e" & Environment.NewLine &
                      "       ON Stock.Cheptel = e.Cheptel;" & Environment.NewLine &
                      Environment.NewLine &
                      "     UPDATE stats.ETAT_STOCK_N98" & Environment.NewLine &
                      "     SET StockActuel = 0" & Environment.NewLine &
                      "     WHERE StockActuel IS NULL;" & Environment.NewLine &
                      Environment.NewLine &
                      "     -- Chargement du stock de boucles en commande" & Environment.NewLine &
                      "     UPDATE e" & Environment.NewLine &
                      "     SET e.StockEnCommande = StockCommande.NbN98Commande" & Environment.NewLine &
                      "     FROM" & Environment.NewLine &
                      "       (SELECT c.NuEnt AS Cheptel," & Environment.NewLine &
                      "               SUM(l.NbCom) AS NbN98Commande" & Environment.NewLine &
                      "        FROM belterex.LCM l" & Environment.NewLine &
                      "        INNER JOIN belterex.CMO c" & Environment.NewLine &
                      "        ON ((l.NuCom = c.NuCom) AND (l.Departement = c.Departement))" & Environment.NewLine &
                      "        WHERE ((l.TypLigCom='4')" & Environment.NewLine &
                      "           AND (c.TDaLiv Is Null))" & Environment.NewLine &
                      "        GROUP BY c.NuEnt" & Environment.NewLine &
                      "       ) AS StockCommande" & Environment.NewLine &
                      "       INNER JOIN stats.ETAT_STOCK_N98 e" & Environment.NewLine &
                      "       ON StockCommande.Cheptel = e.Cheptel;" & Environment.NewLine &
                      Environment.NewLine &
                      "     UPDATE stats.ETAT_STOCK_N98" & Environment.NewLine &
                      "     SET StockEnCommande = 0" & Environment.NewLine &
                      "     WHERE StockEnCommande IS NULL;" & Environment.NewLine &
                      Environment.NewLine &
                      "     -- Chargement du stock N-2 de boucles" & Environment.NewLine &
                      "     UPDATE e" & Environment.NewLine &
                      "     SET e.StockPlus2ans = StockPlus2ans.NbN98Plus2ans" & Environment.NewLine &
                      "     FROM" & Environment.NewLine &
                      "       (SELECT s.Cheptel," & Environment.NewLine &
                      "               Count(s.Bovin) AS NbN98Plus2ans" & Environment.NewLine &
                      "        FROM belterex.V_STOCK_N98_DISPO s" & Environment.NewLine &
                      "        WHERE s.TDAttribution<=DATEADD(year,-2,@DtFicSKB)" & Environment.NewLine &
                      "        GROUP BY s.Cheptel" & Environment.NewLine &
                      "       ) AS StockPlus2ans" & Environment.NewLine &
                      "       INNER JOIN stats.ETAT_STOCK_N98 e" & Environment.NewLine &
                      "       ON StockPlus2ans.Cheptel = e.Cheptel;" & Environment.NewLine &
                      Environment.NewLine &
                      "     UPDATE stats.ETAT_STOCK_N98" & Environment.NewLine &
                      "     SET StockPlus2ans = 0" & Environment.NewLine &
                      "     WHERE StockPlus2ans IS NULL;" & Environment.NewLine &
                      Environment.NewLine &
                      "     -- Calcul du nombre total de boucles disponibles (actuel + en commande)" & Environment.NewLine &
                      "     UPDATE stats.ETAT_STOCK_N98" & Environment.NewLine &
                      "     SET StockTotal = StockActuel + StockEnCommande;" & Environment.NewLine &
                      Environment.NewLine &
                      "     -- Calcul du nombre total de boucles disponibles (actuel + en commande)" & Environment.NewLine &
                      "     UPDATE stats.ETAT_STOCK_N98" & Environment.NewLine &
                      "     SET TauxStockRestant =" & Environment.NewLine &
                      "         ((convert(decimal(7,2), StockTotal)" & Environment.NewLine &
                      "         / convert(decimal(7,2), NbNaissances12mois))*100)" & Environment.NewLine &
                      "     WHERE NbNaissances12mois > 0;" & Environment.NewLine &
                      Environment.NewLine &
                      "END")
      ' This runs the procedure altered just above, so stats.ETAT_STOCK_N98 is truncated and
      ' rebuilt with one row per CHS farm. Through the LEFT JOIN, NbTotalBovins is 0 for a farm
      ' with no active animals. Each count is written by an INNER JOIN update, then set to 0 where
      ' no match was found, which keeps StockTotal = StockActuel + StockEnCommande from being
      ' NULL. Births and older females are measured one year back from the latest TDNais in MVT,
      ' not from the server clock. The rate converts to decimal(7,2) to avoid integer division: a
      ' StockTotal of 50 over 40 births gives 125.00, where int division gives 100. Farms with no
      ' births are skipped.
      Enqueue("EXEC stats.sp_Calcul_Etat_Stock_N98")
    End Sub

  End Class

End Namespace
