Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Upgrade step from schema version 6 to 7. It replaces the stock statistics procedure and adds
    ''' the département 68 reload together with the procedures that call it.
    ''' </summary>
    Friend NotInheritable Class Version0006To0007Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Each construction asks BelterexDataWorker.NewInstance for a worker and builds a new
        ''' BelterexDataChecker, then hands both to the base updater together with the version pair.
        ''' The constructor takes no arguments, so it always chooses these same two collaborators
        ''' for this step, and a caller cannot swap in others through it.
        ''' </summary>
        Public Sub New()
            ' 6 and 7 are the schema versions this step upgrades from and to.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 6, 7)
        End Sub

        ''' <summary>
        ''' All statements for this step come from Maj_STATS, in the order written there.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Maj_STATS only passes SQL text to EnqueueWithInfo; nothing in this class opens a
            ' connection or runs that text. The order of the calls matters. FillTableSIG68 is
            ' created before any procedure that executes it is altered or created, and
            ' sp_SPTBAF_V_CHS comes last. A new statement for this step goes in as another
            ' EnqueueWithInfo call inside Maj_STATS, at the point where it must run.
            Maj_STATS()
        End Sub

#Region "STATS"

        ''' <summary>
        ''' Each procedure is passed in a separate call because CREATE or ALTER PROCEDURE must be
        ''' the only statement in its batch. The ALTER statements need procedures that already exist
        ''' in version 6. The CREATE statements need names that do not exist yet.
        ''' </summary>
        Private Sub Maj_STATS()

            ' The procedure rebuilds stats.ETAT_STOCK_N98 from scratch. TRUNCATE empties the
            ' table, and V_MVT_ELEVEUR_BOVIN_ACTIF supplies one row per Cheptel. Each count is
            ' then joined in by Cheptel, and a follow-up UPDATE turns NULL into 0 for holdings the
            ' join missed. Dates are measured from the latest MVT.TDNais and SKB.TDaUtil, not from
            ' the server clock. StockTotal is StockActuel plus StockEnCommande. TauxStockRestant
            ' is StockTotal divided by births, times 100, so 30 tags against 40 births gives
            ' 75.00. Holdings with no births keep TauxStockRestant unset, which avoids dividing by
            ' zero. Values of 100000 or more make the decimal(7,2) conversion fail.
            Me.EnqueueWithInfo("ALTER PROCEDURE stats.sp_Calcul_Etat_Stock_N98" & vbNewLine &
            "AS" & vbNewLine &
            "BEGIN" & vbNewLine &
            vbNewLine &
            "     -- Cette procédure recharge les données concernant l'état du stock de N98 par éleveur" & vbNewLine &
            "     -- Table : stats.ETAT_STOCK_N98" & vbNewLine &
            vbNewLine &
            "     /* Utilise les tables" & vbNewLine &
            "                - belterex.MVT" & vbNewLine &
            "                - belterex.SKB" & vbNewLine &
            "                - belterex.LCM" & vbNewLine &
            "                - belterex.CMO" & vbNewLine &
            "     */" & vbNewLine &
            vbNewLine &
            vbNewLine &
            vbNewLine &
            "     -- Recherche de la date de copie du fichier MVT" & vbNewLine &
            "     DECLARE @DtFicMVT datetime;" & vbNewLine &
            "     SELECT @DtFicMVT = (SELECT Max(belterex.MVT.TDNais) AS MaxDeTDNais" & vbNewLine &
            "                         FROM belterex.MVT);" & vbNewLine &
            vbNewLine &
            "     -- Recherche de la date de copie du fichier SKB" & vbNewLine &
            "     DECLARE @DtFicSKB datetime;" & vbNewLine &
            "     SELECT @DtFicSKB = (SELECT Max(belterex.SKB.TDaUtil) AS MaxDeTDaUtil" & vbNewLine &
            "                         FROM belterex.SKB);" & vbNewLine &
            vbNewLine &
            "     -- Vidage de la TABLE" & vbNewLine &
            "     TRUNCATE TABLE stats.ETAT_STOCK_N98;" & vbNewLine &
            vbNewLine &
            "     -- Chargement de tous les éleveurs bovins" & vbNewLine &
            "     INSERT INTO stats.ETAT_STOCK_N98 (Cheptel, NbTotalBovins, DtMajMVT, DtMajSKB)" & vbNewLine &
            "     SELECT belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel," & vbNewLine &
            "            belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.NbBovin," & vbNewLine &
            "            @DtFicMVT AS DtMajMVT," & vbNewLine &
            "            @DtFicSKB AS DtMajSKB" & vbNewLine &
            "     FROM belterex.V_MVT_ELEVEUR_BOVIN_ACTIF;" & vbNewLine &
            vbNewLine &
            "     -- Chargement du nombre de naissances des 12 derniers mois" & vbNewLine &
            "     UPDATE stats.ETAT_STOCK_N98" & vbNewLine &
            "     SET stats.ETAT_STOCK_N98.NbNaissances12mois = Naissances12mois.NbNaissances" & vbNewLine &
            "     FROM" & vbNewLine &
            "       (SELECT belterex.MVT.Cheptel," & vbNewLine &
            "               Count(belterex.MVT.Bovin) AS NbNaissances" & vbNewLine &
            "        FROM belterex.MVT" & vbNewLine &
            "        WHERE ((belterex.MVT.TDNais>=DATEADD(year,-1,@DtFicMVT))" & vbNewLine &
            "           AND (belterex.MVT.CauseE='N')" & vbNewLine &
            "           AND (belterex.MVT.Bovin Not Like '6769%'))" & vbNewLine &
            "        GROUP BY belterex.MVT.Cheptel" & vbNewLine &
            "       ) AS Naissances12mois" & vbNewLine &
            "       INNER JOIN stats.ETAT_STOCK_N98" & vbNewLine &
            "       ON Naissances12mois.Cheptel = stats.ETAT_STOCK_N98.Cheptel;" & vbNewLine &
            vbNewLine &
            "     UPDATE stats.ETAT_STOCK_N98" & vbNewLine &
            "     SET stats.ETAT_STOCK_N98.NbNaissances12mois = 0" & vbNewLine &
            "     WHERE stats.ETAT_STOCK_N98.NbNaissances12mois IS NULL;" & vbNewLine &
            vbNewLine &
            "     -- Chargement du nombre de femelles de plus de 12 mois" & vbNewLine &
            "     UPDATE stats.ETAT_STOCK_N98" & vbNewLine &
            "     SET stats.ETAT_STOCK_N98.NbFemellesPlus1an = FemellesPlus1an.NbFemelles" & vbNewLine &
            "     FROM" & vbNewLine &
            "       (SELECT belterex.MVT.Cheptel, Count(belterex.MVT.Bovin) AS NbFemelles" & vbNewLine &
            "        FROM belterex.MVT" & vbNewLine &
            "        WHERE ((belterex.MVT.Sexe='2')" & vbNewLine &
            "           AND (belterex.MVT.TDNais<DateAdd(year,-1,@DtFicMVT))" & vbNewLine &
            "           AND (belterex.MVT.TDsortie Is Null))" & vbNewLine &
            "        GROUP BY belterex.MVT.Cheptel" & vbNewLine &
            "       ) AS FemellesPlus1an" & vbNewLine &
            "       INNER JOIN stats.ETAT_STOCK_N98" & vbNewLine &
            "       ON FemellesPlus1an.Cheptel = stats.ETAT_STOCK_N98.Cheptel;" & vbNewLine &
            vbNewLine &
            "     UPDATE stats.ETAT_STOCK_N98" & vbNewLine &
            "     SET stats.ETAT_STOCK_N98.NbFemellesPlus1an = 0" & vbNewLine &
            "     WHERE stats.ETAT_STOCK_N98.NbFemellesPlus1an IS NULL;" & vbNewLine &
            vbNewLine &
            "     -- Chargement du stock actuel de boucles" & vbNewLine &
            "     UPDATE stats.ETAT_STOCK_N98" & vbNewLine &
            "     SET stats.ETAT_STOCK_N98.StockActuel = Stock.NbN98" & vbNewLine &
            "     FROM" & vbNewLine &
            "       (SELECT belterex.V_STOCK_N98_DISPO.Cheptel," & vbNewLine &
            "               Count(belterex.V_STOCK_N98_DISPO.Bovin) AS NbN98" & vbNewLine &
            "        FROM belterex.V_STOCK_N98_DISPO" & vbNewLine &
            "        GROUP BY belterex.V_STOCK_N98_DISPO.Cheptel" & vbNewLine &
            "       ) AS Stock" & vbNewLine &
            "       INNER JOIN stats.ETAT_STOCK_N98" & vbNewLine &
            "       ON Stock.Cheptel = stats.ETAT_STOCK_N98.Cheptel;" & vbNewLine &
            vbNewLine &
            "     UPDATE stats.ETAT_STOCK_N98" & vbNewLine &
            "     SET stats.ETAT_STOCK_N98.StockActuel = 0" & vbNewLine &
            "     WHERE stats.ETAT_STOCK_N98.StockActuel IS NULL;" & vbNewLine &
            vbNewLine &
            "     -- Chargement du stock de boucles en commande" & vbNewLine &
            "     UPDATE stats.ETAT_STOCK_N98" & vbNewLine &
            "     SET stats.ETAT_STOCK_N98.StockEnCommande = StockCommande.NbN98Commande" & vbNewLine &
            "     FROM" & vbNewLine &
            "       (SELECT belterex.CMO.NuEnt AS Cheptel," & vbNewLine &
            "               Sum(belterex.LCM.NbCom) AS NbN98Commande" & vbNewLine &
            "        FROM belterex.LCM" & vbNewLine &
            "        INNER JOIN belterex.CMO ON belterex.LCM.NuCom = belterex.CMO.NuCom" & vbNewLine &
            "        WHERE ((belterex.LCM.TypLigCom='4')" & vbNewLine &
            "           AND (belterex.CMO.TDaLiv Is Null))" & vbNewLine &
            "        GROUP BY belterex.CMO.NuEnt" & vbNewLine &
            "       ) AS StockCommande" & vbNewLine &
            "       INNER JOIN stats.ETAT_STOCK_N98" & vbNewLine &
            "       ON StockCommande.Cheptel = stats.ETAT_STOCK_N98.Cheptel;" & vbNewLine &
            vbNewLine &
            "     UPDATE stats.ETAT_STOCK_N98" & vbNewLine &
            "     SET stats.ETAT_STOCK_N98.StockEnCommande = 0" & vbNewLine &
            "     WHERE stats.ETAT_STOCK_N98.StockEnCommande IS NULL;" & vbNewLine &
            vbNewLine &
            "     -- Chargement du stock N-2 de boucles" & vbNewLine &
            "     UPDATE stats.ETAT_STOCK_N98" & vbNewLine &
            "     SET stats.ETAT_STOCK_N98.StockPlus2ans = StockPlus2ans.NbN98Plus2ans" & vbNewLine &
            "     FROM" & vbNewLine &
            "       (SELECT belterex.V_STOCK_N98_DISPO.Cheptel," & vbNewLine &
            "               Count(belterex.V_STOCK_N98_DISPO.Bovin) AS NbN98Plus2ans" & vbNewLine &
            "        FROM belterex.V_STOCK_N98_DISPO" & vbNewLine &
            "        WHERE belterex.V_STOCK_N98_DISPO.TDAttribution<=DATEADD(year,-2,@DtFicSKB)" & vbNewLine &
            "        GROUP BY belterex.V_STOCK_N98_DISPO.Cheptel" & vbNewLine &
            "       ) AS StockPlus2ans" & vbNewLine &
            "       INNER JOIN stats.ETAT_STOCK_N98" & vbNewLine &
            "       ON StockPlus2ans.Cheptel = stats.ETAT_STOCK_N98.Cheptel;" & vbNewLine &
            vbNewLine &
            "     UPDATE stats.ETAT_STOCK_N98" & vbNewLine &
            "     SET stats.ETAT_STOCK_N98.StockPlus2ans = 0" & vbNewLine &
            "     WHERE stats.ETAT_STOCK_N98.StockPlus2ans IS NULL;" & vbNewLine &
            vbNewLine &
            "     -- Calcul du nombre total de boucles disponibles (actuel + en commande)" & vbNewLine &
            "     UPDATE stats.ETAT_STOCK_N98" & vbNewLine &
            "     SET stats.ETAT_STOCK_N98.StockTotal = stats.ETAT_STOCK_N98.StockActuel + stats.ETAT_STOCK_N98.StockEnCommande;" & vbNewLine &
            vbNewLine &
            "     -- Calcul du nombre total de boucles disponibles (actuel + en commande)" & vbNewLine &
            "     UPDATE stats.ETAT_STOCK_N98" & vbNewLine &
            "     SET stats.ETAT_STOCK_N98.TauxStockRestant =" & vbNewLine &
            "         ((convert(decimal(7,2), stats.ETAT_STOCK_N98.StockTotal)" & vbNewLine &
            "         / convert(decimal(7,2), stats.ETAT_STOCK_N98.NbNaissances12mois))*100)" & vbNewLine &
            "     WHERE stats.ETAT_STOCK_N98.NbNaissances12mois > 0;" & vbNewLine &
            vbNewLine &
            "END")

            ' Each of CHEPID, CHEPAC, CHEPCO and PERSID is reloaded by deleting its rows tagged
            ' COOC 'X680' and inserting them again with that tag. Only X680 rows belong to this
            ' procedure, and other rows are left alone. The inserts have no column list, so the
            ' SELECT order must match each table's columns. CHEPID and PERSID keep only rows whose
            ' commune and postal code match RFCOPO, minus four commune codes, and CHEPID also
            ' needs a CHS row. CHEPID selects Cheptel starting '68', while CHEPAC and CHEPCO use
            ' ADR.Departement='68'. The '01/01/1950' literals read the same under day-first and
            ' month-first date settings.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.FillTableSIG68" & vbNewLine &
            "AS" & vbNewLine &
            "BEGIN" & vbNewLine &
            vbNewLine &
            "     /* Chargement de CHEPID pour le Haut-Rhin à partir de ADR et CHS */" & vbNewLine &
            "     DELETE FROM belterex.CHEPID" & vbNewLine &
            "     WHERE COOC='X680';" & vbNewLine &
            vbNewLine &
            "     INSERT INTO belterex.CHEPID" & vbNewLine &
            "     SELECT 'FR' AS COPACH," & vbNewLine &
            "            a68.Cheptel AS NUCHEP," & vbNewLine &
            "            a68.COPOST," & vbNewLine &
            "            a68.NUDEPA," & vbNewLine &
            "            a68.NUCOMM," & vbNewLine &
            "            a68.Adresse AS ADRES1," & vbNewLine &
            "            a68.Adresse2 AS ADRES2," & vbNewLine &
            "            NULL AS TYEXPL," & vbNewLine &
            "            '01/01/1950' AS DCRE," & vbNewLine &
            "            '01/01/1950' AS DMAJ," & vbNewLine &
            "            'X680' AS COOC," & vbNewLine &
            "            'X' AS COSI," & vbNewLine &
            "            '0' AS COSU," & vbNewLine &
            "            ch.TypExp AS COTYEI" & vbNewLine &
            "      FROM (SELECT copo.COPOST," & vbNewLine &
            "                   copo.NUDEPA," & vbNewLine &
            "                   copo.NUCOMM," & vbNewLine &
            "                   ad.*" & vbNewLine &
            "            FROM (SELECT c.COPOST," & vbNewLine &
            "                        c.NUDEPA," & vbNewLine &
            "                        c.NUCOMM," & vbNewLine &
            "                        a.Cheptel AS Chep" & vbNewLine &
            "                   FROM belterex.ADR a" & vbNewLine &
            "                   INNER JOIN belterex.RFCOPO c" & vbNewLine &
            "                   ON (a.Commune = c.LIBELO) AND (a.CPostal = c.COPOST)" & vbNewLine &
            "                   WHERE (a.Cheptel Like '68%')" & vbNewLine &
            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68053')" & vbNewLine &
            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68346')" & vbNewLine &
            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68369')" & vbNewLine &
            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68220')" & vbNewLine &
            "                  ) AS copo" & vbNewLine &
            "            INNER JOIN belterex.ADR ad" & vbNewLine &
            "            ON copo.Chep = ad.Cheptel" & vbNewLine &
            "           ) AS a68" & vbNewLine &
            "      INNER JOIN belterex.CHS ch" & vbNewLine &
            "      ON a68.Cheptel = ch.Cheptel;" & vbNewLine &
            vbNewLine &
            "     /* Chargement de CHEPAC pour le Haut-Rhin à partir de ADR */" & vbNewLine &
            "     DELETE FROM belterex.CHEPAC" & vbNewLine &
            "     WHERE COOC='X680';" & vbNewLine &
            vbNewLine &
            "     INSERT INTO belterex.CHEPAC" & vbNewLine &
            "     SELECT 'FR' AS COPACH," & vbNewLine &
            "            a.Cheptel AS NUCHEP," & vbNewLine &
            "            '01/01/1950' AS DACRCH," & vbNewLine &
            "            a.TDFin AS DACECH," & vbNewLine &
            "            '0' AS COSICO," & vbNewLine &
            "            '01/01/1950' AS DCRE," & vbNewLine &
            "            '01/01/1950' AS DMAJ," & vbNewLine &
            "            'X680' AS COOC," & vbNewLine &
            "            'X' AS COSI," & vbNewLine &
            "            '0' AS COSU" & vbNewLine &
            "     FROM belterex.ADR a" & vbNewLine &
            "     WHERE a.Departement='68'" & vbNewLine &
            vbNewLine &
            "     /* Chargement de CHEPCO pour le Haut-Rhin à partir de ADR et DET */" & vbNewLine &
            "     DELETE FROM belterex.CHEPCO" & vbNewLine &
            "     WHERE COOC='X680';" & vbNewLine &
            vbNewLine &
            "     INSERT INTO belterex.CHEPCO" & vbNewLine &
            "     SELECT 'FR' AS COPACH," & vbNewLine &
            "            a.Cheptel AS NUCHEP," & vbNewLine &
            "            '01/01/1950' AS DADECO," & vbNewLine &
            "            d.NUPERS AS NUDETE," & vbNewLine &
            "            a.TDFin AS DAFICO," & vbNewLine &
            "            '0' AS COSICO," & vbNewLine &
            "            '01/01/1950' AS DCRE," & vbNewLine &
            "            '01/01/1950' AS DMAJ," & vbNewLine &
            "            'X680' AS COOC," & vbNewLine &
            "            'X' AS COSI," & vbNewLine &
            "            '0' AS COSU" & vbNewLine &
            "     FROM belterex.ADR a" & vbNewLine &
            "     INNER JOIN belterex.DET d" & vbNewLine &
            "     ON d.Cheptel = a.Cheptel" & vbNewLine &
            "     WHERE a.Departement='68'" & vbNewLine &
            vbNewLine &
            "     /* Chargement de PERSID pour le Haut-Rhin à partir de DET */" & vbNewLine &
            "     DELETE FROM belterex.PERSID" & vbNewLine &
            "     WHERE COOC='X680';" & vbNewLine &
            vbNewLine &
            "     INSERT INTO belterex.PERSID" & vbNewLine &
            "     SELECT DISTINCT d68.NUPERS," & vbNewLine &
            "            d68.Civil AS SICIVI," & vbNewLine &
            "            d68.COPOST," & vbNewLine &
            "            d68.NUDEPA," & vbNewLine &
            "            d68.NUCOMM," & vbNewLine &
            "            d68.Nom AS NORASO," & vbNewLine &
            "            NULL AS PRENOM," & vbNewLine &
            "            d68.Adresse AS ADRES1," & vbNewLine &
            "            d68.Adresse2 AS ADRES2," & vbNewLine &
            "            d68.Tel1 AS NUTELE," & vbNewLine &
            "            '01/01/1950' AS DCRE," & vbNewLine &
            "            '01/01/1950' AS DMAJ," & vbNewLine &
            "            'X680' AS COOC," & vbNewLine &
            "            'X' AS COSI," & vbNewLine &
            "            '0' AS COSU," & vbNewLine &
            "            NULL AS NUSIPE," & vbNewLine &
            "            'FR' AS COPRED," & vbNewLine &
            "            d68.Detenteur AS DetenteurBDNI" & vbNewLine &
            "      FROM (SELECT copo.COPOST," & vbNewLine &
            "                   copo.NUDEPA," & vbNewLine &
            "                   copo.NUCOMM," & vbNewLine &
            "                   d.*" & vbNewLine &
            "            FROM (SELECT c.COPOST," & vbNewLine &
            "                        c.NUDEPA," & vbNewLine &
            "                        c.NUCOMM," & vbNewLine &
            "                        de.Detenteur AS NuDet" & vbNewLine &
            "                   FROM belterex.DET de" & vbNewLine &
            "                   INNER JOIN belterex.RFCOPO c" & vbNewLine &
            "                   ON (de.Commune = c.LIBELO) AND (de.CPostal = c.COPOST)" & vbNewLine &
            "                   WHERE (de.Detenteur Not Like '067%')" & vbNewLine &
            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68053')" & vbNewLine &
            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68346')" & vbNewLine &
            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68369')" & vbNewLine &
            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68220')" & vbNewLine &
            "                  ) AS copo" & vbNewLine &
            "            INNER JOIN belterex.DET d" & vbNewLine &
            "            ON copo.NuDet = d.Detenteur" & vbNewLine &
            "           ) AS d68" & vbNewLine &
            "       WHERE d68.Cheptel not like '67%';" & vbNewLine &
            vbNewLine &
            "END")

            ' The rows from tmp.PERSID_HorsDep are added before the département 68 reload. That
            ' reload deletes only PERSID rows tagged COOC 'X680', so hand-loaded rows survive it
            ' unless they carry that tag. SELECT * requires tmp.PERSID_HorsDep to have PERSID's
            ' columns in the same order.
            Me.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_X_PERSID" & vbNewLine &
            "AS" & vbNewLine &
            "BEGIN" & vbNewLine &
            vbNewLine &
            "     /* Chargement de détenteur Hors département manuellement */" & vbNewLine &
            "     INSERT INTO belterex.PERSID" & vbNewLine &
            "     SELECT * FROM tmp.PERSID_HorsDep;" & vbNewLine &
            vbNewLine &
            "     /* Maj 68 */" & vbNewLine &
            "     EXEC belterex.FillTableSIG68;" & vbNewLine &
            vbNewLine &
            vbNewLine &
            "END")

            ' CREATE PROCEDURE fails if the name already exists, so this step expects a version-6
            ' database without these procedures. Loading any one of the source or target tables
            ' now rebuilds all four département 68 tables. Running several of these wrappers in a
            ' row repeats that work but gives the same end result, because of the
            ' delete-then-insert.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBAF_X_CHEPID" & vbNewLine &
            "AS" & vbNewLine &
            "BEGIN" & vbNewLine &
            vbNewLine &
            "     /* Maj 68 */" & vbNewLine &
            "     EXEC belterex.FillTableSIG68;" & vbNewLine &
            vbNewLine &
            vbNewLine &
            "END")

            ' Same département 68 reload as the other wrappers, created here for CHEPCO.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBAF_X_CHEPCO" & vbNewLine &
            "AS" & vbNewLine &
            "BEGIN" & vbNewLine &
            vbNewLine &
            "     /* Maj 68 */" & vbNewLine &
            "     EXEC belterex.FillTableSIG68;" & vbNewLine &
            vbNewLine &
            vbNewLine &
            "END")

            ' Same département 68 reload as the other wrappers, created here for CHEPAC.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBAF_X_CHEPAC" & vbNewLine &
            "AS" & vbNewLine &
            "BEGIN" & vbNewLine &
            vbNewLine &
            "     /* Maj 68 */" & vbNewLine &
            "     EXEC belterex.FillTableSIG68;" & vbNewLine &
            vbNewLine &
            vbNewLine &
            "END")

            ' Same reload, run after ADR, which feeds CHEPID, CHEPAC and CHEPCO.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBAF_V_ADR" & vbNewLine &
            "AS" & vbNewLine &
            "BEGIN" & vbNewLine &
            vbNewLine &
            "     /* Maj 68 */" & vbNewLine &
            "     EXEC belterex.FillTableSIG68;" & vbNewLine &
            vbNewLine &
            vbNewLine &
            "END")

            ' Same reload, run after DET, which feeds CHEPCO and PERSID.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBAF_VS_DET" & vbNewLine &
            "AS" & vbNewLine &
            "BEGIN" & vbNewLine &
            vbNewLine &
            "     /* Maj 68 */" & vbNewLine &
            "     EXEC belterex.FillTableSIG68;" & vbNewLine &
            vbNewLine &
            vbNewLine &
            "END")

            ' The NULL bit columns are set to 0 before the derived columns are computed.
            ' Conditions such as AdhCL='0' are false on NULL, so an unset flag would otherwise
            ' keep a holding out of the AdhHCP and Categorie rules. AdhHCP is filled in the same
            ' way before it is derived, and the derivation sets it to 1 for bovine holdings that
            ' have neither AdhCL nor AdhCCBV. Categorie is decided by the mix of AdhCL, AdhCCBV
            ' and AdhHCP: none of the first two with HCP gives 'HCP', AdhCL alone gives 'CPL',
            ' AdhCCBV alone gives 'CPV', and both give 'CPLV'. Any other mix leaves Categorie as
            ' it was. The Gr* columns are only ever set to 1 here. CodeINSEE is the first five
            ' characters of Cheptel, so a Cheptel beginning '68123' gets '68123'. GrpV values '-0'
            ' and '00' are turned into NULL. The département 68 reload runs last because it reads
            ' CHS.TypExp, which is then already cleaned.
            Me.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_V_CHS" & vbNewLine &
            "AS" & vbNewLine &
            "BEGIN" & vbNewLine &
            vbNewLine &
            "  /* Nettoyage des valeurs 'null' dans les champs de type 'bit' */" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.AdhCCBV=0" & vbNewLine &
            "  WHERE belterex.chs.AdhCCBV IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.AdhFil=0" & vbNewLine &
            "  WHERE belterex.chs.AdhFil IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.AdhCIA=0" & vbNewLine &
            "  WHERE belterex.chs.AdhCIA IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.AdhGDS=0" & vbNewLine &
            "  WHERE belterex.chs.AdhGDS IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.AtelEngr=0" & vbNewLine &
            "  WHERE belterex.chs.AtelEngr IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.ProdComm=0" & vbNewLine &
            "  WHERE belterex.chs.ProdComm IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.ProdEmb=0" & vbNewLine &
            "  WHERE belterex.chs.ProdEmb IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.GenVia=0" & vbNewLine &
            "  WHERE belterex.chs.GenVia IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.GenLai=0" & vbNewLine &
            "  WHERE belterex.chs.GenLai IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.ProdRepro=0" & vbNewLine &
            "  WHERE belterex.chs.ProdRepro IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.NaisEngr=0" & vbNewLine &
            "  WHERE belterex.chs.NaisEngr IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.VacLai=0" & vbNewLine &
            "  WHERE belterex.chs.VacLai IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.VeauSSMer=0" & vbNewLine &
            "  WHERE belterex.chs.VeauSSMer IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.VeauSev=0" & vbNewLine &
            "  WHERE belterex.chs.VeauSev IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.CaprinLai=0" & vbNewLine &
            "  WHERE belterex.chs.CaprinLai IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.CaprinVia=0" & vbNewLine &
            "  WHERE belterex.chs.CaprinVia IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.Chevaux=0" & vbNewLine &
            "  WHERE belterex.chs.Chevaux IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.AviCuni=0" & vbNewLine &
            "  WHERE belterex.chs.AviCuni IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.Apicult=0" & vbNewLine &
            "  WHERE belterex.chs.Apicult IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.Piscicult=0" & vbNewLine &
            "  WHERE belterex.chs.Piscicult IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.FlagDAB=0" & vbNewLine &
            "  WHERE belterex.chs.FlagDAB IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.AdhCL=0" & vbNewLine &
            "  WHERE belterex.chs.AdhCL IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.OvinLai=0" & vbNewLine &
            "  WHERE belterex.chs.OvinLai IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.OvinVia=0" & vbNewLine &
            "  WHERE belterex.chs.OvinVia IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.PorcEngr=0" & vbNewLine &
            "  WHERE belterex.chs.PorcEngr IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.PorcNaisEng=0" & vbNewLine &
            "  WHERE belterex.chs.PorcNaisEng IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.PorcNais=0" & vbNewLine &
            "  WHERE belterex.chs.PorcNais IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.VeauBouc=0" & vbNewLine &
            "  WHERE belterex.chs.VeauBouc IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.NaisBrout=0" & vbNewLine &
            "  WHERE belterex.chs.NaisBrout IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.CodEdiRecap=0" & vbNewLine &
            "  WHERE belterex.chs.CodEdiRecap IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.BovPens=0" & vbNewLine &
            "  WHERE belterex.chs.BovPens IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.TypeRecap=0" & vbNewLine &
            "  WHERE belterex.chs.TypeRecap IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.RespIden=0" & vbNewLine &
            "  WHERE belterex.chs.RespIden IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.Habilit=0" & vbNewLine &
            "  WHERE belterex.chs.Habilit IS NULL;" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS" & vbNewLine &
            "  SET belterex.CHS.GrpV=NULL" & vbNewLine &
            "  WHERE ((belterex.chs.GrpV='-0') OR (belterex.chs.GrpV='00'));" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET" & vbNewLine &
            "  belterex.CHS.AdhHCP=0" & vbNewLine &
            "  WHERE belterex.chs.AdhHCP IS NULL;" & vbNewLine &
            vbNewLine &
            "  /* Mise à jour des Champs Calulés sur la table */" & vbNewLine &
            "  UPDATE belterex.CHS" & vbNewLine &
            "  SET belterex.CHS.CodeINSEE = left(belterex.CHS.Cheptel,5);" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET belterex.CHS.GrBovins = 1" & vbNewLine &
            "  WHERE (belterex.CHS.AtelEngr='1')" & vbNewLine &
            "  OR (belterex.CHS.ProdComm='1')" & vbNewLine &
            "  OR (belterex.CHS.ProdEmb='1')" & vbNewLine &
            "  OR (belterex.CHS.GenVia='1')" & vbNewLine &
            "  OR (belterex.CHS.GenLai='1')" & vbNewLine &
            "  OR (belterex.CHS.ProdRepro='1')" & vbNewLine &
            "  OR (belterex.CHS.NaisEngr='1')" & vbNewLine &
            "  OR (belterex.CHS.VacLai='1')" & vbNewLine &
            "  OR (belterex.CHS.NaisBrout='1')" & vbNewLine &
            "  OR (belterex.CHS.VeauBouc='1')" & vbNewLine &
            "  OR (belterex.CHS.VeauSev='1')" & vbNewLine &
            "  OR (belterex.CHS.VeauSSMer='1')" & vbNewLine &
            "  OR (belterex.CHS.BovPens='1');" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET belterex.CHS.GrOvins = 1" & vbNewLine &
            "  WHERE (belterex.CHS.OvinLai='1')" & vbNewLine &
            "  OR (belterex.CHS.OvinVia='1');" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET belterex.CHS.GrCaprins = 1" & vbNewLine &
            "  WHERE (belterex.CHS.CaprinLai='1')" & vbNewLine &
            "  OR (belterex.CHS.CaprinVia='1');" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET belterex.CHS.GrOvins = 1" & vbNewLine &
            "  WHERE (belterex.CHS.OvinLai='1')" & vbNewLine &
            "  OR (belterex.CHS.OvinVia='1');" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET belterex.CHS.GrPorcins = 1" & vbNewLine &
            "  WHERE (belterex.CHS.PorcEngr='1')" & vbNewLine &
            "  OR (belterex.CHS.PorcNais='1')" & vbNewLine &
            "  OR (belterex.CHS.PorcNaisEng='1');" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET belterex.CHS.GrVolailleLapin = 1" & vbNewLine &
            "  WHERE (belterex.CHS.AviCuni='1');" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET belterex.CHS.GrPisciculture = 1" & vbNewLine &
            "  WHERE (belterex.CHS.Piscicult='1');" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET belterex.CHS.GrApiculture = 1" & vbNewLine &
            "  WHERE (belterex.CHS.Apicult='1');" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET belterex.CHS.GrEquins = 1" & vbNewLine &
            "  WHERE (belterex.CHS.Chevaux='1');" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET belterex.CHS.AdhHCP = 1" & vbNewLine &
            "  WHERE ((belterex.CHS.AdhCL='0') AND (belterex.CHS.AdhCCBV='0') AND (belterex.CHS.GrBovins='1'));" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET belterex.CHS.Categorie = 'HCP'" & vbNewLine &
            "  WHERE ((belterex.CHS.AdhCL='0') AND (belterex.CHS.AdhCCBV='0') AND (belterex.CHS.AdhHCP='1'));" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET belterex.CHS.Categorie = 'CPL'" & vbNewLine &
            "  WHERE ((belterex.CHS.AdhCL='1') AND (belterex.CHS.AdhCCBV='0') AND (belterex.CHS.AdhHCP='0'));" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET belterex.CHS.Categorie = 'CPV'" & vbNewLine &
            "  WHERE ((belterex.CHS.AdhCL='0') AND (belterex.CHS.AdhCCBV='1') AND (belterex.CHS.AdhHCP='0'));" & vbNewLine &
            vbNewLine &
            "  UPDATE belterex.CHS SET belterex.CHS.Categorie = 'CPLV'" & vbNewLine &
            "  WHERE ((belterex.CHS.AdhCL='1') AND (belterex.CHS.AdhCCBV='1') AND (belterex.CHS.AdhHCP='0'));" & vbNewLine &
            vbNewLine &
            vbNewLine &
            "  /* Maj 68 */" & vbNewLine &
            "  EXEC belterex.FillTableSIG68;" & vbNewLine &
            vbNewLine &
            vbNewLine &
            "END")

        End Sub

#End Region

    End Class
End Namespace
