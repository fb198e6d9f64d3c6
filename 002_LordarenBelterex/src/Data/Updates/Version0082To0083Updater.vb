Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Schema step from version 82 to 83. It adds form type columns to SKB and flag columns to
    ''' RVG_NUCHEP, then realigns the insert procedures and the ear-tag stock statistics.
    ''' </summary>
    Friend NotInheritable Class Version0082To0083Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

#Region "Constructeur"
        ''' <summary>
        ''' Takes no arguments, as in Version0080To0081Updater. The worker from
        ''' BelterexDataWorker.NewInstance, a new BelterexDataChecker and the versions 82 and 83 are
        ''' all fixed here. In version terms, only these two numbers set this step apart from the
        ''' other steps.
        ''' </summary>
        Public Sub New()
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 82, 83)
        End Sub
#End Region ' Constructeur

#Region "Remplir la liste des commmandes"
        ''' <summary>
        ''' Overrides the base class hook that gathers this step's SQL. It makes ten calls that add
        ''' commands. Four come from Maj_SKB: two columns and two procedures. Six come from
        ''' Maj_RVG_NUCHEP: five columns and one procedure.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Each method adds its columns before altering the procedures that name them. SQL
            ' Server rejects a procedure that references a missing column of an existing table, so
            ' the column steps must stay first within each method.
            Maj_SKB()
            ' Runs after Maj_SKB, but neither method's statements name the other's table or
            ' procedure, and the stock statistics never read RVG_NUCHEP. Swapping the two calls
            ' would not change what any ALTER refers to. Only the order within each method
            ' matters.
            Maj_RVG_NUCHEP()
        End Sub
#End Region ' Remplir la liste des commmandes

#Region "Evolutions de la version 5.16.1"
        ''' <summary>
        ''' Adds the TypForm columns, alters the SKB insert to fill them, then rewrites
        ''' stats.sp_Calcul_Etat_Stock_N98. That procedure sets its windows from the latest
        ''' MVT.TDNais and the latest SKB.TDaUtil, and uses a fixed fallback date when a table is
        ''' empty. Births count from one year before the latest TDNais. Stock counts as old when it
        ''' was attributed two years or more before the latest TDaUtil. Each figure is set to zero
        ''' where no row matched, so StockTotal = StockActuel + StockEnCommande is never null.
        ''' TauxStockRestant is, for example, (30 + 10) / 50 * 100 = 80.00, and it is skipped where
        ''' births are 0.
        ''' </summary>
        Private Sub Maj_SKB()
            ' Both columns must exist before sp_SPTBCH_V_SKB is altered below, or the ALTER fails.
            Me.EnqueueCreateColumn("belterex", "SKB", "TypForm1", "varchar(2)", False)
            ' The new columns are varchar(2), the same as @TypForm1 and @TypForm2, so any value
            ' the procedure accepts fits. No parameter has a default, so every caller must now
            ' pass all 26. The new pair sits between @RepPdt2 and @Departement. A caller passing
            ' values by position without the new two would shift its Departement value into
            ' @TypForm1 and fail for lack of a value. The four date parameters are text converted
            ' with style 102 (yyyy.mm.dd), and a null date is stored as null.
            Me.EnqueueCreateColumn("belterex", "SKB", "TypForm2", "varchar(2)", False)

            ' This is a plain insert with no existence check. Calling it twice with the same data
            ' adds two rows unless a key on SKB rejects the second.
            Me.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_SKB" & System.Environment.NewLine &
                               "       @CodUtil char(1)," & System.Environment.NewLine &
                               "       @TDaUtil char(10)," & System.Environment.NewLine &
                               "       @NuCom int," & System.Environment.NewLine &
                               "       @NuCompRendu int," & System.Environment.NewLine &
                               "       @NuEnt char(8)," & System.Environment.NewLine &
                               "       @TypeBou char(1)," & System.Environment.NewLine &
                               "       @Cheptel char(8)," & System.Environment.NewLine &
                               "       @CpBovin varchar(2)," & System.Environment.NewLine &
                               "       @Bovin varchar(12)," & System.Environment.NewLine &
                               "       @NuSerie varchar(8)," & System.Environment.NewLine &
                               "       @NuTrav varchar(4)," & System.Environment.NewLine &
                               "       @CodReb char(1)," & System.Environment.NewLine &
                               "       @TDComm varchar(10)," & System.Environment.NewLine &
                               "       @TDLivr varchar(10)," & System.Environment.NewLine &
                               "       @TDRetour varchar(10)," & System.Environment.NewLine &
                               "       @NuComFab varchar(8)," & System.Environment.NewLine &
                               "       @CodRetour varchar(1)," & System.Environment.NewLine &
                               "       @Electro varchar(3)," & System.Environment.NewLine &
                               "       @CodeFab varchar(1)," & System.Environment.NewLine &
                               "       @CodeEspece varchar(1)," & System.Environment.NewLine &
                               "       @TypPdt varchar(1)," & System.Environment.NewLine &
                               "       @RepPdt1 varchar(8)," & System.Environment.NewLine &
                               "       @RepPdt2 varchar(8)," & System.Environment.NewLine &
                               "       @TypForm1 varchar(2)," & System.Environment.NewLine &
                               "       @TypForm2 varchar(2)," & System.Environment.NewLine &
                               "       @Departement varchar(2)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                               "     INSERT INTO belterex.SKB" & System.Environment.NewLine &
                               "         (CodUtil," & System.Environment.NewLine &
                               "          TDaUtil," & System.Environment.NewLine &
                               "          NuCom," & System.Environment.NewLine &
                               "          NuCompRendu," & System.Environment.NewLine &
                               "          NuEnt," & System.Environment.NewLine &
                               "          TypeBou," & System.Environment.NewLine &
                               "          Cheptel," & System.Environment.NewLine &
                               "          CpBovin," & System.Environment.NewLine &
                               "          Bovin," & System.Environment.NewLine &
                               "          NuSerie," & System.Environment.NewLine &
                               "          NuTrav," & System.Environment.NewLine &
                               "          CodReb," & System.Environment.NewLine &
                               "          TDComm," & System.Environment.NewLine &
                               "          TDLivr," & System.Environment.NewLine &
                               "          TDRetour," & System.Environment.NewLine &
                               "          NuComFab," & System.Environment.NewLine &
                               "          CodRetour," & System.Environment.NewLine &
                               "          Electro," & System.Environment.NewLine &
                               "          CodeFab," & System.Environment.NewLine &
                               "          CodeEspece," & System.Environment.NewLine &
                               "          TypPdt," & System.Environment.NewLine &
                               "          RepPdt1," & System.Environment.NewLine &
                               "          RepPdt2," & System.Environment.NewLine &
                               "          TypForm1," & System.Environment.NewLine &
                               "          TypForm2," & System.Environment.NewLine &
                               "          Departement)" & System.Environment.NewLine &
                               "     VALUES" & System.Environment.NewLine &
                               "         (@CodUtil," & System.Environment.NewLine &
                               "          CONVERT(datetime, @TDaUtil, 102)," & System.Environment.NewLine &
                               "          @NuCom," & System.Environment.NewLine &
                               "          @NuCompRendu," & System.Environment.NewLine &
                               "          @NuEnt," & System.Environment.NewLine &
                               "          @TypeBou," & System.Environment.NewLine &
                               "          @Cheptel," & System.Environment.NewLine &
                               "          @CpBovin," & System.Environment.NewLine &
                               "          @Bovin," & System.Environment.NewLine &
                               "          @NuSerie," & System.Environment.NewLine &
                               "          @NuTrav," & System.Environment.NewLine &
                               "          @CodReb," & System.Environment.NewLine &
                               "          CONVERT(datetime, @TDComm, 102)," & System.Environment.NewLine &
                               "          CONVERT(datetime, @TDLivr, 102)," & System.Environment.NewLine &
                               "          CONVERT(datetime, @TDRetour, 102)," & System.Environment.NewLine &
                               "          @NuComFab," & System.Environment.NewLine &
                               "          @CodRetour," & System.Environment.NewLine &
                               "          @Electro," & System.Environment.NewLine &
                               "          @CodeFab," & System.Environment.NewLine &
                               "          @CodeEspece," & System.Environment.NewLine &
                               "          @TypPdt," & System.Environment.NewLine &
                               "          @RepPdt1," & System.Environment.NewLine &
                               "          @RepPdt2," & System.Environment.NewLine &
                               "          @TypForm1," & System.Environment.NewLine &
                               "          @TypForm2," & System.Environment.NewLine &
                               "          @Departement);" & System.Environment.NewLine & System.Environment.NewLine &
                               "END")
            ' The statistics table is rebuilt from scratch on every run. It is truncated, filled
            ' with one row per herd in belterex.CHS, and then each figure is set by its own UPDATE.
            Me.EnqueueWithInfo("ALTER PROCEDURE stats.sp_Calcul_Etat_Stock_N98" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     -- Cette procédure recharge les données concernant l'état du stock de N98 par éleveur" & System.Environment.NewLine &
                               "     -- Table : stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     /* Utilise les tables" & System.Environment.NewLine &
                               "                - belterex.MVT" & System.Environment.NewLine &
                               "                - belterex.SKB" & System.Environment.NewLine &
                               "                - belterex.LCM" & System.Environment.NewLine &
                               "                - belterex.CMO" & System.Environment.NewLine &
                               "     */" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     -- Recherche de la date de copie du fichier MVT" & System.Environment.NewLine &
                               "     DECLARE @DtFicMVT datetime;" & System.Environment.NewLine &
                               "     SELECT @DtFicMVT = (SELECT Max(TDNais) AS MaxDeTDNais" & System.Environment.NewLine &
                               "                         FROM belterex.MVT);" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     -- Recherche de la date de copie du fichier SKB" & System.Environment.NewLine &
                               "     DECLARE @DtFicSKB datetime;" & System.Environment.NewLine &
                               "     SELECT @DtFicSKB = (SELECT Max(TDaUtil) AS MaxDeTDaUtil" & System.Environment.NewLine &
                               "                         FROM belterex.SKB);" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "	 -- Gestion des valeurs NULL" & System.Environment.NewLine &
                               "	 IF (@DtFicMVT IS NULL) SET @DtFicMVT='01/01/1950';" & System.Environment.NewLine &
                               "     IF (@DtFicSKB IS NULL) SET @DtFicSKB='01/01/1950';" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     -- Vidage de la TABLE" & System.Environment.NewLine &
                               "     TRUNCATE TABLE stats.ETAT_STOCK_N98;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     -- Chargement de tous les éleveurs connus" & System.Environment.NewLine &
                               "     INSERT INTO stats.ETAT_STOCK_N98 (Cheptel, NbTotalBovins, DtMajMVT, DtMajSKB)" & System.Environment.NewLine &
                               "     SELECT c.Cheptel," & System.Environment.NewLine &
                               "            ISNULL(m.NbBovin, 0) As NbBovins," & System.Environment.NewLine &
                               "            @DtFicMVT AS DtMajMVT," & System.Environment.NewLine &
                               "            @DtFicSKB AS DtMajSKB" & System.Environment.NewLine &
                               "     FROM belterex.CHS c" & System.Environment.NewLine &
                               "     LEFT JOIN belterex.V_MVT_ELEVEUR_BOVIN_ACTIF m" & System.Environment.NewLine &
                               "     ON ((c.CpCheptel=m.CpCheptel) AND (c.Cheptel=m.Cheptel));" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     -- Chargement du nombre de naissances des 12 derniers mois" & System.Environment.NewLine &
                               "     UPDATE e" & System.Environment.NewLine &
                               "     SET e.NbNaissances12mois = Naissances12mois.NbNaissances" & System.Environment.NewLine &
                               "     FROM" & System.Environment.NewLine &
                               "       (SELECT m.Cheptel," & System.Environment.NewLine &
                               "               Count(m.Bovin) AS NbNaissances" & System.Environment.NewLine &
                               "        FROM belterex.MVT m" & System.Environment.NewLine &
                               "        WHERE ((m.TDNais>=DATEADD(year,-1,@DtFicMVT))" & System.Environment.NewLine &
                               "           AND (m.CauseE='N')" & System.Environment.NewLine &
                               "           AND (m.Bovin Not Like '6769%'))" & System.Environment.NewLine &
                               "        GROUP BY m.Cheptel" & System.Environment.NewLine &
                               "       ) AS Naissances12mois" & System.Environment.NewLine &
                               "       INNER JOIN stats.ETAT_STOCK_N98 e" & System.Environment.NewLine &
                               "       ON Naissances12mois.Cheptel = e.Cheptel;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     UPDATE stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                               "     SET NbNaissances12mois = 0" & System.Environment.NewLine &
                               "     WHERE NbNaissances12mois IS NULL;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     -- Chargement du nombre de femelles de plus de 12 mois" & System.Environment.NewLine &
                               "     UPDATE e" & System.Environment.NewLine &
                               "     SET e.NbFemellesPlus1an = FemellesPlus1an.NbFemelles" & System.Environment.NewLine &
                               "     FROM" & System.Environment.NewLine &
                               "       (SELECT m.Cheptel, Count(m.Bovin) AS NbFemelles" & System.Environment.NewLine &
                               "        FROM belterex.MVT m" & System.Environment.NewLine &
                               "        WHERE ((m.Sexe='2')" & System.Environment.NewLine &
                               "           AND (m.TDNais<DateAdd(year,-1,@DtFicMVT))" & System.Environment.NewLine &
                               "           AND (m.TDsortie Is Null))" & System.Environment.NewLine &
                               "        GROUP BY m.Cheptel" & System.Environment.NewLine &
                               "       ) AS FemellesPlus1an" & System.Environment.NewLine &
                               "       INNER JOIN stats.ETAT_STOCK_N98 e" & System.Environment.NewLine &
                               "       ON FemellesPlus1an.Cheptel = e.Cheptel;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     UPDATE stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                               "     SET NbFemellesPlus1an = 0" & System.Environment.NewLine &
                               "     WHERE NbFemellesPlus1an IS NULL;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     -- Chargement du stock actuel de boucles" & System.Environment.NewLine &
                               "     UPDATE e" & System.Environment.NewLine &
                               "     SET e.StockActuel = Stock.NbN98" & System.Environment.NewLine &
                               "     FROM" & System.Environment.NewLine &
                               "       (SELECT s.Cheptel," & System.Environment.NewLine &
                               "               Count(s.Bovin) AS NbN98" & System.Environment.NewLine &
                               "        FROM belterex.V_STOCK_ELEVEUR_DISPO s" & System.Environment.NewLine &
                               "        GROUP BY s.Cheptel" & System.Environment.NewLine &
                               "       ) AS Stock" & System.Environment.NewLine &
                               "       INNER JOIN stats.ETAT_STOCK_N98 e" & System.Environment.NewLine &
                               "       ON Stock.Cheptel = e.Cheptel;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     UPDATE stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                               "     SET StockActuel = 0" & System.Environment.NewLine &
                               "     WHERE StockActuel IS NULL;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     -- Chargement du stock de boucles en commande" & System.Environment.NewLine &
                               "     UPDATE e" & System.Environment.NewLine &
                               "     SET e.StockEnCommande = StockCommande.NbN98Commande" & System.Environment.NewLine &
                               "     FROM" & System.Environment.NewLine &
                               "       (SELECT c.NuEnt AS Cheptel," & System.Environment.NewLine &
                               "               Sum(l.NbCom) AS NbN98Commande" & System.Environment.NewLine &
                               "        FROM belterex.LCM l" & System.Environment.NewLine &
                               "        INNER JOIN belterex.CMO c" & System.Environment.NewLine &
                               "        ON ((l.NuCom = c.NuCom) AND (l.Departement = c.Departement))" & System.Environment.NewLine &
                               "        WHERE ((l.TypLigCom='4')" & System.Environment.NewLine &
                               "           AND (c.TDaLiv Is Null))" & System.Environment.NewLine &
                               "        GROUP BY c.NuEnt" & System.Environment.NewLine &
                               "       ) AS StockCommande" & System.Environment.NewLine &
                               "       INNER JOIN stats.ETAT_STOCK_N98 e" & System.Environment.NewLine &
                               "       ON StockCommande.Cheptel = e.Cheptel;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     UPDATE stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                               "     SET StockEnCommande = 0" & System.Environment.NewLine &
                               "     WHERE StockEnCommande IS NULL;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     -- Chargement du stock N-2 de boucles" & System.Environment.NewLine &
                               "     UPDATE e" & System.Environment.NewLine &
                               "     SET e.StockPlus2ans = StockPlus2ans.NbN98Plus2ans" & System.Environment.NewLine &
                               "     FROM" & System.Environment.NewLine &
                               "       (SELECT s.Cheptel," & System.Environment.NewLine &
                               "               Count(s.Bovin) AS NbN98Plus2ans" & System.Environment.NewLine &
                               "        FROM belterex.V_STOCK_ELEVEUR_DISPO s" & System.Environment.NewLine &
                               "        WHERE s.TDAttribution<=DATEADD(year,-2,@DtFicSKB)" & System.Environment.NewLine &
                               "        GROUP BY s.Cheptel" & System.Environment.NewLine &
                               "       ) AS StockPlus2ans" & System.Environment.NewLine &
                               "       INNER JOIN stats.ETAT_STOCK_N98 e" & System.Environment.NewLine &
                               "       ON StockPlus2ans.Cheptel = e.Cheptel;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     UPDATE stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                               "     SET StockPlus2ans = 0" & System.Environment.NewLine &
                               "     WHERE StockPlus2ans IS NULL;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     -- Calcul du nombre total de boucles disponibles (actuel + en commande)" & System.Environment.NewLine &
                               "     UPDATE stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                               "     SET StockTotal = StockActuel + StockEnCommande;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     -- Calcul du nombre total de boucles disponibles (actuel + en commande)" & System.Environment.NewLine &
                               "     UPDATE stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                               "     SET TauxStockRestant =" & System.Environment.NewLine &
                               "         ((convert(decimal(7,2), StockTotal)" & System.Environment.NewLine &
                               "         / convert(decimal(7,2), NbNaissances12mois))*100)" & System.Environment.NewLine &
                               "     WHERE NbNaissances12mois > 0;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")
        End Sub

        Private Sub Maj_RVG_NUCHEP()
            ' CHEPID, ABOLCH, IPGMOU and CHESTU are added with the default 'N'. IPG_MAJ has no
            ' default.
            Me.EnqueueCreateColumn("belterex", "RVG_NUCHEP", "CHEPID", "char(1)", False, False, "'N'")
            ' ABOLCH is char(1), like the @ABOLCH parameter. The procedure always names this
            ' column in its INSERT. So if 'N' becomes a column default, a caller passing NULL
            ' still stores NULL, because an explicit NULL in INSERT ... VALUES does not trigger a
            ' default.
            Me.EnqueueCreateColumn("belterex", "RVG_NUCHEP", "ABOLCH", "char(1)", False, False, "'N'")
            ' IPGMOU follows the same pattern as CHEPID and ABOLCH: one character, 'N' as the
            ' seventh argument, and a matching char(1) parameter in the procedure.
            Me.EnqueueCreateColumn("belterex", "RVG_NUCHEP", "IPGMOU", "char(1)", False, False, "'N'")
            ' IPG_MAJ is the only new column here typed datetime and given no 'N' argument. The
            ' procedure passes @IPG_MAJ straight through without conversion, so its value is
            ' stored as sent, null included.
            Me.EnqueueCreateColumn("belterex", "RVG_NUCHEP", "IPG_MAJ", "datetime", False)
            ' CHESTU is added last and is also the last column and parameter of the procedure.
            ' Because the INSERT names its columns, the position a column takes in the table does
            ' not matter to the procedure. Only the column list and the VALUES list must stay in
            ' the same order.
            Me.EnqueueCreateColumn("belterex", "RVG_NUCHEP", "CHESTU", "char(1)", False, False, "'N'")

            ' This is an insert with no existence check, and NUCHEP is right-trimmed before
            ' storage.
            Me.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_RVG_NUCHEP" & System.Environment.NewLine &
                               "       @COPACH char(2)," & System.Environment.NewLine &
                               "       @NUCHEP char(8)," & System.Environment.NewLine &
                               "       @CODACT char(1)," & System.Environment.NewLine &
                               "       @COSU char(1)," & System.Environment.NewLine &
                               "       @DCRE datetime," & System.Environment.NewLine &
                               "       @DMAJ datetime," & System.Environment.NewLine &
                               "       @UCRE varchar(10)," & System.Environment.NewLine &
                               "       @UMAJ varchar(10)," & System.Environment.NewLine &
                               "       @ORIG varchar(1)," & System.Environment.NewLine &
                               "       @CHEPID char(1)," & System.Environment.NewLine &
                               "       @ABOLCH char(1)," & System.Environment.NewLine &
                               "       @IPGMOU char(1)," & System.Environment.NewLine &
                               "       @IPG_MAJ datetime," & System.Environment.NewLine &
                               "       @CHESTU char(1)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                               "     INSERT INTO belterex.RVG_NUCHEP" & System.Environment.NewLine &
                               "           (COPACH," & System.Environment.NewLine &
                               "            NUCHEP," & System.Environment.NewLine &
                               "            CODACT," & System.Environment.NewLine &
                               "            COSU," & System.Environment.NewLine &
                               "            DCRE," & System.Environment.NewLine &
                               "            DMAJ," & System.Environment.NewLine &
                               "            UCRE," & System.Environment.NewLine &
                               "            UMAJ," & System.Environment.NewLine &
                               "            ORIG," & System.Environment.NewLine &
                               "            CHEPID," & System.Environment.NewLine &
                               "            ABOLCH," & System.Environment.NewLine &
                               "            IPGMOU," & System.Environment.NewLine &
                               "            IPG_MAJ," & System.Environment.NewLine &
                               "            CHESTU)" & System.Environment.NewLine &
                               "     VALUES" & System.Environment.NewLine &
                               "           (@COPACH," & System.Environment.NewLine &
                               "            RTRIM(@NUCHEP)," & System.Environment.NewLine &
                               "            CONVERT(bit,@CODACT)," & System.Environment.NewLine &
                               "            @COSU," & System.Environment.NewLine &
                               "            @DCRE," & System.Environment.NewLine &
                               "            @DMAJ," & System.Environment.NewLine &
                               "            @UCRE," & System.Environment.NewLine &
                               "            @UMAJ," & System.Environment.NewLine &
                               "            @ORIG," & System.Environment.NewLine &
                               "            @CHEPID," & System.Environment.NewLine &
                               "            @ABOLCH," & System.Environment.NewLine &
                               "            @IPGMOU," & System.Environment.NewLine &
                               "            @IPG_MAJ," & System.Environment.NewLine &
                               "            @CHESTU)" & System.Environment.NewLine & System.Environment.NewLine &
                               "END")
        End Sub
#End Region ' Evolutions de la version 5.16.1

    End Class
End Namespace
