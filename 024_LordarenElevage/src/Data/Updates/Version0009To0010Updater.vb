Namespace Lordaren.Elevage.Data.Updates

    ''' <summary>
    ''' Schema step that replaces the mass-mailing bovine search, rewrites the ear-tag order form
    ''' and ECB membership fee searches, and adds the edition type foreign key on the mailing
    ''' history.
    ''' </summary>
    Friend NotInheritable Class Version0009To0010Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments and builds its own dependencies: each updater gets a new
        ''' EdeDataChecker and whatever EdeDataWorker.NewInstance() returns. The version pair is
        ''' fixed constants, so an instance of this class always describes the step from 9 to 10.
        ''' The SQL it runs is queued separately, in FillSqlCommands.
        ''' </summary>
        Public Sub New()
            ' EdeDataWorker.NewInstance() and a new EdeDataChecker go to the base updater. The
            ' last two arguments, 9 and 10, are the same pair as in the class name and must change
            ' with it.
            MyBase.New(EdeDataWorker.NewInstance(), _
                       New EdeDataChecker(), _
                       9, 10)
        End Sub

        ''' <summary>
        ''' The steps are queued in this order: drop the old mass-mailing search, create its
        ''' replacement, alter the ear-tag order form search, add the foreign key on the mailing
        ''' history, then alter the membership fee extraction. CREATE PROCEDURE fails if
        ''' ede.sp_cherche_edit_masse_bovin already exists, and each ALTER PROCEDURE fails if its
        ''' procedure does not. The dropped name ends in _actif and the created one does not, so
        ''' callers must use the new name.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            'Drop de la proc stockée
            MyBase.EnqueueDropProcedure("ede.sp_cherche_edit_masse_bovin_actif", True)

            'Create de la proc stockée
            MyBase.EnqueueWithInfo("CREATE PROCEDURE ede.sp_cherche_edit_masse_bovin" & Environment.NewLine & _
                                   "      @idEditDeb int," & Environment.NewLine & _
                                   "      @idEditFin int," & Environment.NewLine & _
                                   "      @Departement varchar(3)," & Environment.NewLine & _
                                   "      @SearchMasse bit," & Environment.NewLine & _
                                   "      @SearchPonct bit," & Environment.NewLine & _
                                   "      @CdAnnee Char(2)," & Environment.NewLine & _
                                   "      @AdhCL bit," & Environment.NewLine & _
                                   "      @AdhCCBV bit," & Environment.NewLine & _
                                   "      @AdhHCP bit," & Environment.NewLine & _
                                   "      @AdhCLCCBV bit," & Environment.NewLine & _
                                   "      @bTestAvecBovins bit," & Environment.NewLine & _
                                   "      @bAvecBovins bit," & Environment.NewLine & _
                                   "      @bTestCheptelCPB bit," & Environment.NewLine & _
                                   "      @CheptelCPB bit," & Environment.NewLine & _
                                   "      @bTestMaxDtSortie bit," & Environment.NewLine & _
                                   "      @MaxDtSortie datetime," & Environment.NewLine & _
                                   "      @bTestAvecStockN98 bit," & Environment.NewLine & _
                                   "      @bAvecStockN98 bit" & Environment.NewLine & _
                                   "AS" & Environment.NewLine & _
                                   "BEGIN" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "  -- Mise à jour des valeurs NULL" & Environment.NewLine & _
                                   "  IF (@bTestAvecBovins IS NULL) SET @bTestAvecBovins=0;" & Environment.NewLine & _
                                   "  IF (@bAvecBovins IS NULL) SET @bAvecBovins=0;" & Environment.NewLine & _
                                   "  IF (@bTestCheptelCPB IS NULL) SET @bTestCheptelCPB=0;" & Environment.NewLine & _
                                   "  IF (@CheptelCPB IS NULL) SET @CheptelCPB=0;" & Environment.NewLine & _
                                   "  IF (@bTestMaxDtSortie IS NULL) SET @bTestMaxDtSortie=0;" & Environment.NewLine & _
                                   "  IF (@bTestAvecStockN98 IS NULL) SET @bTestAvecStockN98=0;" & Environment.NewLine & _
                                   "  IF (@bAvecStockN98 IS NULL) SET @bAvecStockN98=0;" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "  -- Création des tables CTE pour sélectionner les éleveurs à faire" & Environment.NewLine & _
                                   "  WITH" & Environment.NewLine & _
                                   "  tmp_EditMasse /* Selection des éditions faites */" & Environment.NewLine & _
                                   "  AS (" & Environment.NewLine & _
                                   "      SELECT *" & Environment.NewLine & _
                                   "      FROM ede.EDI_HISTO" & Environment.NewLine & _
                                   "      WHERE ((((TypeEdition=1) AND (@SearchMasse=1)) OR ((TypeEdition=2) AND (@SearchPonct=1)))" & Environment.NewLine & _
                                   "           AND (CdEdition BETWEEN @idEditDeb AND @idEditFin)" & Environment.NewLine & _
                                   "           AND (CdAnnee=@CdAnnee))" & Environment.NewLine & _
                                   "     )," & Environment.NewLine & _
                                   "  tmp_EleveursBovinsOuverts /* Mise en relation des éditions avec tous les éléveurs avec activité bovine ouverte et choix de ceux qui n'ont pas d'édition */" & Environment.NewLine & _
                                   "  AS (" & Environment.NewLine & _
                                   "      SELECT pr.CpCheptel," & Environment.NewLine & _
                                   "             pr.Cheptel," & Environment.NewLine & _
                                   "             pr.TDDebPr" & Environment.NewLine & _
                                   "      FROM (SELECT *" & Environment.NewLine & _
                                   "            FROM belterex.PRD" & Environment.NewLine & _
                                   "            WHERE ((Espece = 'B') AND (TDFinPr Is NULL))" & Environment.NewLine & _
                                   "           ) pr" & Environment.NewLine & _
                                   "      INNER JOIN belterex.CHS c" & Environment.NewLine & _
                                   "      ON ((pr.CpCheptel=c.CpCheptel) AND (pr.Cheptel=c.Cheptel))" & Environment.NewLine & _
                                   "      LEFT JOIN tmp_EditMasse e" & Environment.NewLine & _
                                   "      ON ((pr.CpCheptel = e.CpTiers) AND (pr.Cheptel = e.NumTiers))" & Environment.NewLine & _
                                   "      WHERE ((e.IdEditHisto Is Null) AND (c.TypExp='10'))" & Environment.NewLine & _
                                   "      GROUP BY pr.CpCheptel, pr.Cheptel, pr.TDDebPr" & Environment.NewLine & _
                                   "     )," & Environment.NewLine & _
                                   "  tmp_EleveursInfo /* Raccroche NbBovin, NbBoucles et DtMaxSortie */" & Environment.NewLine & _
                                   "  AS (" & Environment.NewLine & _
                                   "      SELECT e.*," & Environment.NewLine & _
                                   "             m.NbBovin," & Environment.NewLine & _
                                   "             adhCPB.DtDebCpb," & Environment.NewLine & _
                                   "             bouc.NbBoucles," & Environment.NewLine & _
                                   "             dMax.DtMaxSortie" & Environment.NewLine & _
                                   "      FROM tmp_EleveursBovinsOuverts e" & Environment.NewLine & _
                                   "      LEFT JOIN belterex.V_MVT_ELEVEUR_BOVIN_ACTIF m" & Environment.NewLine & _
                                   "      ON (e.Cheptel = m.Cheptel)" & Environment.NewLine & _
                                   "      LEFT JOIN (SELECT Cheptel," & Environment.NewLine & _
                                   "                        COUNT(*) AS NbBoucles" & Environment.NewLine & _
                                   "                 FROM belterex.V_STOCK_N98_DISPO" & Environment.NewLine & _
                                   "                 GROUP BY Cheptel" & Environment.NewLine & _
                                   "                ) bouc" & Environment.NewLine & _
                                   "      ON (e.Cheptel=bouc.Cheptel)" & Environment.NewLine & _
                                   "      LEFT JOIN (SELECT Cheptel," & Environment.NewLine & _
                                   "                        MIN(ec.TDDebCon) AS DtDebCpb" & Environment.NewLine & _
                                   "                 FROM belterex.ECB ec" & Environment.NewLine & _
                                   "                 WHERE ec.TDFinCon IS NULL" & Environment.NewLine & _
                                   "                 GROUP BY Cheptel" & Environment.NewLine & _
                                   "                ) adhCPB" & Environment.NewLine & _
                                   "      ON (e.Cheptel=adhCPB.Cheptel)" & Environment.NewLine & _
                                   "      LEFT JOIN (SELECT mv.CpCheptel," & Environment.NewLine & _
                                   "                        mv.Cheptel," & Environment.NewLine & _
                                   "                        MAX(mv.TDsortie) AS DtMaxSortie" & Environment.NewLine & _
                                   "                 FROM belterex.MVT mv" & Environment.NewLine & _
                                   "                 GROUP BY mv.CpCheptel, mv.Cheptel" & Environment.NewLine & _
                                   "                ) dMax" & Environment.NewLine & _
                                   "      ON ((e.CpCheptel=dMax.CpCheptel) AND (e.Cheptel=dMax.Cheptel))" & Environment.NewLine & _
                                   "     )," & Environment.NewLine & _
                                   "  tmp_MajDate /* Mise à Null de DtMaxSortie si non cohérant avec TDDebPr */" & Environment.NewLine & _
                                   "  AS (SELECT t1.CpCheptel," & Environment.NewLine & _
                                   "             t1.Cheptel," & Environment.NewLine & _
                                   "             t1.NbBovin," & Environment.NewLine & _
                                   "             t1.DtDebCpb," & Environment.NewLine & _
                                   "             t1.NbBoucles," & Environment.NewLine & _
                                   "             t1.TDDebPr," & Environment.NewLine & _
                                   "             t1.DtMaxSortie" & Environment.NewLine & _
                                   "      FROM tmp_EleveursInfo t1" & Environment.NewLine & _
                                   "      WHERE t1.DtMaxSortie>t1.TDDebPr" & Environment.NewLine & _
                                   "      UNION" & Environment.NewLine & _
                                   "      SELECT t2.CpCheptel," & Environment.NewLine & _
                                   "             t2.Cheptel," & Environment.NewLine & _
                                   "             t2.NbBovin," & Environment.NewLine & _
                                   "             t2.DtDebCpb," & Environment.NewLine & _
                                   "             t2.NbBoucles," & Environment.NewLine & _
                                   "             t2.TDDebPr," & Environment.NewLine & _
                                   "             NULL" & Environment.NewLine & _
                                   "      FROM tmp_EleveursInfo t2" & Environment.NewLine & _
                                   "      WHERE ((t2.DtMaxSortie<=t2.TDDebPr) OR (t2.DtMaxSortie IS NULL))" & Environment.NewLine & _
                                   "     )," & Environment.NewLine & _
                                   "  tmp_EleveursNbBovins /* Recherche sur le critère AvecBovins*/" & Environment.NewLine & _
                                   "  AS (SELECT *" & Environment.NewLine & _
                                   "      FROM tmp_MajDate e" & Environment.NewLine & _
                                   "      WHERE (" & Environment.NewLine & _
                                   "             ((@bTestAvecBovins=1)" & Environment.NewLine & _
                                   "              AND" & Environment.NewLine & _
                                   "              (" & Environment.NewLine & _
                                   "               ((@bAvecBovins=1) AND (e.NbBovin IS NOT NULL))" & Environment.NewLine & _
                                   "               OR" & Environment.NewLine & _
                                   "               ((@bAvecBovins=0) AND (e.NbBovin IS NULL))" & Environment.NewLine & _
                                   "              )" & Environment.NewLine & _
                                   "             )" & Environment.NewLine & _
                                   "             OR" & Environment.NewLine & _
                                   "             (@bTestAvecBovins=0)" & Environment.NewLine & _
                                   "            )" & Environment.NewLine & _
                                   "     )," & Environment.NewLine & _
                                   "  tmp_EleveursDateSortie /* Recherche sur le critère avec date limite */" & Environment.NewLine & _
                                   "  AS (SELECT *" & Environment.NewLine & _
                                   "      FROM tmp_EleveursNbBovins m" & Environment.NewLine & _
                                   "      WHERE (" & Environment.NewLine & _
                                   "             ((@bTestMaxDtSortie=1)" & Environment.NewLine & _
                                   "              AND" & Environment.NewLine & _
                                   "              (" & Environment.NewLine & _
                                   "               ((@MaxDtSortie IS NOT NULL) AND (m.DtMaxSortie<=@MaxDtSortie))" & Environment.NewLine & _
                                   "               OR" & Environment.NewLine & _
                                   "               ((@MaxDtSortie IS NULL) AND (m.DtMaxSortie IS NULL))" & Environment.NewLine & _
                                   "              )" & Environment.NewLine & _
                                   "             )" & Environment.NewLine & _
                                   "             OR" & Environment.NewLine & _
                                   "             (@bTestMaxDtSortie=0)" & Environment.NewLine & _
                                   "            )" & Environment.NewLine & _
                                   "     )," & Environment.NewLine & _
                                   "  tmp_EleveursStockN98 /* Recherche sur le critère AvecStockN98 */" & Environment.NewLine & _
                                   "  AS (SELECT *" & Environment.NewLine & _
                                   "      FROM tmp_EleveursDateSortie e" & Environment.NewLine & _
                                   "      WHERE (" & Environment.NewLine & _
                                   "             ((@bTestAvecStockN98=1)" & Environment.NewLine & _
                                   "              AND" & Environment.NewLine & _
                                   "              (" & Environment.NewLine & _
                                   "               ((@bAvecStockN98=1) AND (e.NbBoucles IS NOT NULL))" & Environment.NewLine & _
                                   "               OR" & Environment.NewLine & _
                                   "               ((@bAvecStockN98=0) AND (e.NbBoucles IS NULL))" & Environment.NewLine & _
                                   "              )" & Environment.NewLine & _
                                   "             )" & Environment.NewLine & _
                                   "             OR" & Environment.NewLine & _
                                   "             (@bTestAvecStockN98=0)" & Environment.NewLine & _
                                   "            )" & Environment.NewLine & _
                                   "     )," & Environment.NewLine & _
                                   "  tmp_EleveursCpb /* Recherche sur le critère CheptelCpb */" & Environment.NewLine & _
                                   "  AS (SELECT *" & Environment.NewLine & _
                                   "      FROM tmp_EleveursStockN98 e" & Environment.NewLine & _
                                   "      WHERE (" & Environment.NewLine & _
                                   "             ((@bTestCheptelCPB=1)" & Environment.NewLine & _
                                   "              AND" & Environment.NewLine & _
                                   "              (" & Environment.NewLine & _
                                   "               ((@CheptelCPB=1) AND (e.DtDebCpb IS NOT NULL))" & Environment.NewLine & _
                                   "               OR" & Environment.NewLine & _
                                   "               ((@CheptelCPB=0) AND (e.DtDebCpb IS NULL))" & Environment.NewLine & _
                                   "              )" & Environment.NewLine & _
                                   "             )" & Environment.NewLine & _
                                   "             OR" & Environment.NewLine & _
                                   "             (@bTestCheptelCPB=0)" & Environment.NewLine & _
                                   "            )" & Environment.NewLine & _
                                   "     )," & Environment.NewLine & _
                                   "  tmp_TiersSelectionnes /* Récupération des tiers */" & Environment.NewLine & _
                                   "  AS (" & Environment.NewLine & _
                                   "      SELECT c.*, e.NbBovin, e.DtDebCpb, e.NbBoucles, e.TDDebPr, e.DtMaxSortie" & Environment.NewLine & _
                                   "      FROM belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine & _
                                   "      INNER JOIN tmp_EleveursCpb e" & Environment.NewLine & _
                                   "      ON ((c.PaysTiers = e.CpCheptel) AND (c.NumTiers = e.Cheptel))" & Environment.NewLine & _
                                   "     )" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine & _
                                   "  SELECT *" & Environment.NewLine & _
                                   "  FROM tmp_TiersSelectionnes" & Environment.NewLine & _
                                   "  WHERE (((CategorieCheptelBovin='CPL') AND (@AdhCL=1))" & Environment.NewLine & _
                                   "         OR" & Environment.NewLine & _
                                   "         ((CategorieCheptelBovin='CPV') AND (@AdhCCBV=1))" & Environment.NewLine & _
                                   "         OR" & Environment.NewLine & _
                                   "         (((CategorieCheptelBovin='HCP') OR (CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine & _
                                   "         OR" & Environment.NewLine & _
                                   "         ((CategorieCheptelBovin='CPLV') AND (@AdhCLCCBV=1)))" & Environment.NewLine & _
                                   "        AND (NumTiers LIKE @Departement)" & Environment.NewLine & _
                                   "  ORDER BY PaysTiers, NumTiers;" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "END")


            'Modification de la proc SP_CHERCHE_EDIT_MASSE_BON_COMMANDE_BOVIN_PRETABULE
            MyBase.EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_masse_bon_commande_bovin_pretabule" & Environment.NewLine & _
                                   "      @Departement varchar(3)," & Environment.NewLine & _
                                   "      @AdhCPL bit," & Environment.NewLine & _
                                   "      @AdhCPV bit," & Environment.NewLine & _
                                   "      @AdhHCP bit," & Environment.NewLine & _
                                   "      @AdhCPLV bit," & Environment.NewLine & _
                                   "      @TauxLimite int" & Environment.NewLine & _
                                   "AS" & Environment.NewLine & _
                                   "BEGIN" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "  -- Initialisation de la date limite du dernier bon envoyé (J - 6 mois)" & Environment.NewLine & _
                                   "  DECLARE @DtLimiteDernierBonCommande datetime;" & Environment.NewLine & _
                                   "  SELECT @DtLimiteDernierBonCommande = DATEADD(month,-6,GETDATE());" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "  -- Requête d'extraction des cheptels au format <tiers>" & Environment.NewLine & _
                                   "  WITH" & Environment.NewLine & _
                                   "  tmp_Selection" & Environment.NewLine & _
                                   "  AS (" & Environment.NewLine & _
                                   "      SELECT Chept.*" & Environment.NewLine & _
                                   "      FROM stats.V_ETAT_STOCK_N98 et" & Environment.NewLine & _
                                   "      INNER JOIN belterex.V_CheptelAsTiers_DernierDet Chept" & Environment.NewLine & _
                                   "      ON Chept.NumTiers=et.Cheptel" & Environment.NewLine & _
                                   "      WHERE (et.NbTotalBovins>0) AND /* On ne prend que les cheptels avec des bovins présents */" & Environment.NewLine & _
                                   "            (" & Environment.NewLine & _
                                   "             (/* Règle 1 : Cheptels avec femelles de plus de 1 an" & Environment.NewLine & _
                                   "                                     des naissances les 12 derniers mois" & Environment.NewLine & _
                                   "                                     moins de @TauxLimite de stock restant" & Environment.NewLine & _
                                   "                                     pas de bon édité depuis au moins 6 mois */" & Environment.NewLine & _
                                   "                  (et.NbNaissances12mois>0)" & Environment.NewLine & _
                                   "              AND (et.NbFemellesPlus1an>0)" & Environment.NewLine & _
                                   "              AND (et.TauxStockRestant<=@TauxLimite)" & Environment.NewLine & _
                                   "              AND ((et.DtDernierEnvoiBonCommande<@DtLimiteDernierBonCommande) OR (et.DtDernierEnvoiBonCommande is null))" & Environment.NewLine & _
                                   "             )" & Environment.NewLine & _
                                   "           OR" & Environment.NewLine & _
                                   "             (/* Règle 2 : Cheptels avec femelles de plus de 1 an" & Environment.NewLine & _
                                   "                                         de 2 à 4 naissances les 12 derniers mois" & Environment.NewLine & _
                                   "                                         1 boucle dans le stock restant et un stock supérieur à @TauxLimite des besoins" & Environment.NewLine & _
                                   "                                         pas de bon édité depuis au moins 6 mois */" & Environment.NewLine & _
                                   "                  (et.NbNaissances12mois>=2)" & Environment.NewLine & _
                                   "              AND (et.NbNaissances12mois<=4)" & Environment.NewLine & _
                                   "              AND (et.NbFemellesPlus1an>0)" & Environment.NewLine & _
                                   "              AND (et.StockTotal=1)" & Environment.NewLine & _
                                   "              AND (et.TauxStockRestant>@TauxLimite)" & Environment.NewLine & _
                                   "              AND ((et.DtDernierEnvoiBonCommande<@DtLimiteDernierBonCommande) OR (et.DtDernierEnvoiBonCommande is null))" & Environment.NewLine & _
                                   "             )" & Environment.NewLine & _
                                   "            )" & Environment.NewLine & _
                                   "     )" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine & _
                                   "  SELECT *" & Environment.NewLine & _
                                   "  FROM tmp_Selection" & Environment.NewLine & _
                                   "  WHERE (((CategorieCheptelBovin='CPL') AND (@AdhCPL=1))" & Environment.NewLine & _
                                   "         OR" & Environment.NewLine & _
                                   "         ((CategorieCheptelBovin='CPV') AND (@AdhCPV=1))" & Environment.NewLine & _
                                   "         OR" & Environment.NewLine & _
                                   "         (((CategorieCheptelBovin='HCP') OR (CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine & _
                                   "         OR" & Environment.NewLine & _
                                   "         ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine & _
                                   "        AND (NumTiers LIKE @Departement)" & Environment.NewLine & _
                                   "  ORDER BY NumTiers;" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "END")

            'Création de la FK
            MyBase.EnqueueCreateForeignKey("ede.EDI_HISTO", "EDI_HISTO_fk", "CdEdition", "ref.EDI_TYPEEDITION", "IdEdition", "NO ACTION", "NO ACTION")

            'Modification de la proc sp_extract_cheptel_for_cotisation_ECB
            MyBase.EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_ECB" & Environment.NewLine & _
                                   "       @CdAnnee Char(2)," & Environment.NewLine & _
                                   "       @AdhCPL bit," & Environment.NewLine & _
                                   "       @AdhCPV bit," & Environment.NewLine & _
                                   "       @AdhHCP bit," & Environment.NewLine & _
                                   "       @AdhCPLV bit," & Environment.NewLine & _
                                   "       @CdPrestation int," & Environment.NewLine & _
                                   "       @Departement varchar(3)," & Environment.NewLine & _
                                   "       @MaxElev int" & Environment.NewLine & _
                                   "AS" & Environment.NewLine & _
                                   "BEGIN" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "     IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "     WITH" & Environment.NewLine & _
                                   "     tmp_Eleveurs /* Table temporaire des éleveurs à facturer */" & Environment.NewLine & _
                                   "     AS (" & Environment.NewLine & _
                                   "         SELECT mv.Cheptel AS NumCheptel," & Environment.NewLine & _
                                   "                mv.NbBovin," & Environment.NewLine & _
                                   "                ec.TDDebCon AS DtDebECB," & Environment.NewLine & _
                                   "                ec.TDFinCon AS DtFinECB," & Environment.NewLine & _
                                   "                ul.TDaCrea AS DtDebCL," & Environment.NewLine & _
                                   "                ul.TDaCes AS DtFinCL," & Environment.NewLine & _
                                   "                ch.AdhFil," & Environment.NewLine & _
                                   "                ch.AdhCCBV," & Environment.NewLine & _
                                   "                ch.AdhCL," & Environment.NewLine & _
                                   "                ch.Categorie" & Environment.NewLine & _
                                   "        FROM belterex.V_MVT_ELEVEUR_BOVIN_ACTIF mv" & Environment.NewLine & _
                                   "        INNER JOIN ((belterex.ECB ec LEFT JOIN belterex.CL_UL ul ON ec.Cheptel = ul.Cheptel)" & Environment.NewLine & _
                                   "        INNER JOIN belterex.CHS ch ON ec.Cheptel = ch.Cheptel) ON mv.Cheptel = ch.Cheptel" & Environment.NewLine & _
                                   "        WHERE (" & Environment.NewLine & _
                                   "               ((@CdAnnee<='08') AND (" & Environment.NewLine & _
                                   "                                      ((ec.TDFinCon Is Null) AND (ul.TDaCrea Is Null))" & Environment.NewLine & _
                                   "                                      OR" & Environment.NewLine & _
                                   "                                      ((ec.TDFinCon Is Null) AND (ul.TDaCes Is Not Null))" & Environment.NewLine & _
                                   "                                     ) -- Tous les adhérents actifs Hors CL" & Environment.NewLine & _
                                   "               )" & Environment.NewLine & _
                                   "               OR" & Environment.NewLine & _
                                   "               ((@CdAnnee>'08') AND (ec.TDFinCon Is Null)) -- Tous les adhérents actifs" & Environment.NewLine & _
                                   "              )" & Environment.NewLine & _
                                   "        )," & Environment.NewLine & _
                                   "     tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine & _
                                   "     AS (" & Environment.NewLine & _
                                   "         SELECT e.*," & Environment.NewLine & _
                                   "                com.IDCommande" & Environment.NewLine & _
                                   "         FROM (SELECT c.IDCommande," & Environment.NewLine & _
                                   "                      c.NumTiers" & Environment.NewLine & _
                                   "               FROM INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & Environment.NewLine & _
                                   "               WHERE ((c.CdPrestation=@CdPrestation)" & Environment.NewLine & _
                                   "                      AND" & Environment.NewLine & _
                                   "                      (((@CdAnnee='08') AND (GETDATE()>'01/01/2009') AND (c.DtSaisie>'20080701')) -- Facturation de l'année 2008 sur 2008 en janvier 2009" & Environment.NewLine & _
                                   "                      OR" & Environment.NewLine & _
                                   "                      ((@CdAnnee='08') AND (GETDATE()<'01/01/2009') AND (c.DtSaisie<'20080701')) -- Facturation de l'année 2007 sur 2008 en juin 2008" & Environment.NewLine & _
                                   "                      OR" & Environment.NewLine & _
                                   "                      ((@CdAnnee<>'08') AND (c.CdAnnee=@CdAnnee)))" & Environment.NewLine & _
                                   "                     )" & Environment.NewLine & _
                                   "              ) AS com" & Environment.NewLine & _
                                   "         RIGHT JOIN tmp_Eleveurs e" & Environment.NewLine & _
                                   "         ON com.NumTiers = e.NumCheptel" & Environment.NewLine & _
                                   "         WHERE com.IDCommande Is Null" & Environment.NewLine & _
                                   "        )," & Environment.NewLine & _
                                   "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine & _
                                   "     AS (" & Environment.NewLine & _
                                   "         SELECT *" & Environment.NewLine & _
                                   "         FROM tmp_Restant" & Environment.NewLine & _
                                   "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine & _
                                   "               OR" & Environment.NewLine & _
                                   "               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine & _
                                   "               OR" & Environment.NewLine & _
                                   "               (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine & _
                                   "               OR" & Environment.NewLine & _
                                   "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine & _
                                   "        )" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "     /* Renvoi des données */" & Environment.NewLine & _
                                   "     SELECT TOP (@MaxElev)" & Environment.NewLine & _
                                   "            tmp_FiltreCategorie.*" & Environment.NewLine & _
                                   "     FROM tmp_FiltreCategorie" & Environment.NewLine & _
                                   "     WHERE (NumCheptel LIKE @Departement)" & Environment.NewLine & _
                                   "     ORDER BY NumCheptel;" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "END")
        End Sub

    End Class

End Namespace
