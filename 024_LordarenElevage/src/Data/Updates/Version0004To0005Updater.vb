' Upgrades a SQL Server database from schema version 4 to 5 by queuing a fixed list of SQL
' statements through the base updater. The constructor gives the base class a data worker, a data
' checker and the version pair 4 and 5. FillSqlCommands then enqueues the commands in the order
' shown. The first command moves EDI_HISTO rows with CdEdition 908 to CdEdition 20201 and CdAnnee
' '09'. Because the procedures below filter that table on CdEdition and CdAnnee, those rows then
' match under the new code and year. The other commands each replace one procedure or view, and
' each is sent as a separate command because ALTER PROCEDURE and ALTER VIEW must be the first
' statement in their batch.
Option Explicit On
Option Strict On

Imports GallaTor.Core
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

  ''' <summary>
  ''' 4 -> 5 Updater
  ''' </summary>
  Friend NotInheritable Class Version0004To0005Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Default constructor
    ''' </summary>
    Public Sub New()
      ' Hands the base class a worker from EdeDataWorker.NewInstance, a fresh EdeDataChecker and
      ' the version numbers 4 and 5, which match the step named by the class. The updater has no
      ' state of its own beyond what the base class keeps.
      MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 4, 5)
    End Sub

    ''' <summary>
    ''' Fill the SQL command list
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

      ' Update BELTEREX DB
      Me.Enqueue("UPDATE ede.EDI_HISTO SET CdEdition=20201, CdAnnee='09' WHERE CdEdition=908;")

      ' Replaces the bovine order-form search procedure. It sets a cutoff six months before now,
      ' then keeps herds from the stock view that match one of two rules, joined to their tiers
      ' data. Both rules need some births, at least one female over a year old, and a last order
      ' form older than the cutoff or none at all. Rule 1 needs TauxStockRestant <= @TauxLimite.
      ' Rule 2 needs 2 to 4 births, StockTotal = 1 and a rate above the limit, so no herd matches
      ' both rules. For example, with @TauxLimite 30, a herd with 3 births, StockTotal 1 and rate
      ' 45 passes only through rule 2, while the same herd at rate 20 passes through rule 1. Each
      ' category is returned only when its bit flag is 1.
      Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_masse_bon_commande_bovin_pretabule" & Environment.NewLine &
      "      @Departement varchar(3)," & Environment.NewLine &
      "      @AdhCPL bit," & Environment.NewLine &
      "      @AdhCPV bit," & Environment.NewLine &
      "      @AdhHCP bit," & Environment.NewLine &
      "      @AdhCPLV bit," & Environment.NewLine &
      "      @TauxLimite int" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine &
        Environment.NewLine &
        "  -- Initialisation de la date limite du dernier bon envoyé (J - 6 mois)" & Environment.NewLine &
        "  DECLARE @DtLimiteDernierBonCommande datetime;" & Environment.NewLine &
        "  SELECT @DtLimiteDernierBonCommande = DATEADD(month,-6,GETDATE());" & Environment.NewLine &
        Environment.NewLine &
        "  -- Requête d'extraction des cheptels au format <tiers>" & Environment.NewLine &
        "  WITH" & Environment.NewLine &
        "  tmp_Selection" & Environment.NewLine &
        "  AS (" & Environment.NewLine &
        "      SELECT Chept.*" & Environment.NewLine &
        "      FROM stats.V_ETAT_STOCK_N98" & Environment.NewLine &
        "      INNER JOIN belterex.V_CheptelAsTiers_DernierDet Chept" & Environment.NewLine &
        "      ON Chept.NumTiers=stats.V_ETAT_STOCK_N98.Cheptel" & Environment.NewLine &
        "      WHERE (" & Environment.NewLine &
        "             (/* Règle 1 : Cheptels avec femelles de plus de 1 an" & Environment.NewLine &
        "                                     des naissances les 12 derniers mois" & Environment.NewLine &
        "                                     moins de @TauxLimite de stock restant" & Environment.NewLine &
        "                                     pas de bon édité depuis au moins 6 mois */" & Environment.NewLine &
        "                  (stats.V_ETAT_STOCK_N98.NbNaissances12mois>0)" & Environment.NewLine &
        "              AND (stats.V_ETAT_STOCK_N98.NbFemellesPlus1an>0)" & Environment.NewLine &
        "              AND (stats.V_ETAT_STOCK_N98.TauxStockRestant<=@TauxLimite)" & Environment.NewLine &
        "              AND ((stats.V_ETAT_STOCK_N98.DtDernierEnvoiBonCommande<@DtLimiteDernierBonCommande) OR (stats.V_ETAT_STOCK_N98.DtDernierEnvoiBonCommande is null))" & Environment.NewLine &
        "             )" & Environment.NewLine &
        "           OR" & Environment.NewLine &
        "             (/* Règle 2 : Cheptels avec femelles de plus de 1 an" & Environment.NewLine &
        "                                         de 2 à 4 naissances les 12 derniers mois" & Environment.NewLine &
        "                                         1 boucle dans le stock restant et un stock supérieur à @TauxLimite des besoins" & Environment.NewLine &
        "                                         pas de bon édité depuis au moins 6 mois */" & Environment.NewLine &
        "                  (stats.V_ETAT_STOCK_N98.NbNaissances12mois>=2)" & Environment.NewLine &
        "              AND (stats.V_ETAT_STOCK_N98.NbNaissances12mois<=4)" & Environment.NewLine &
        "              AND (stats.V_ETAT_STOCK_N98.NbFemellesPlus1an>0)" & Environment.NewLine &
        "              AND (stats.V_ETAT_STOCK_N98.StockTotal=1)" & Environment.NewLine &
        "              AND (stats.V_ETAT_STOCK_N98.TauxStockRestant>@TauxLimite)" & Environment.NewLine &
        "              AND ((stats.V_ETAT_STOCK_N98.DtDernierEnvoiBonCommande<@DtLimiteDernierBonCommande) OR (stats.V_ETAT_STOCK_N98.DtDernierEnvoiBonCommande is null))" & Environment.NewLine &
        "             )" & Environment.NewLine &
        "            )" & Environment.NewLine &
        "     )" & Environment.NewLine &
        Environment.NewLine &
        "  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine &
        "  SELECT *" & Environment.NewLine &
        "  FROM tmp_Selection" & Environment.NewLine &
        "  WHERE (((CategorieCheptelBovin='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
        "         OR" & Environment.NewLine &
        "         ((CategorieCheptelBovin='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
        "         OR" & Environment.NewLine &
        "         ((CategorieCheptelBovin='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
        "         OR" & Environment.NewLine &
        "         ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
        "        AND (NumTiers LIKE @Departement)" & Environment.NewLine &
        "  ORDER BY NumTiers;" & Environment.NewLine &
        Environment.NewLine &
        "END")

      ' Replaces the search for active breeders with AdhFil = 1 that have no matching edition. The
      ' first CTE takes history rows of type 1 when @SearchMasse = 1 and of type 2 when
      ' @SearchPonct = 1, with CdEdition in the inclusive range and the given CdAnnee. For
      ' example, a range of 10 to 12 includes codes 10 and 12. If both search flags are 0, that
      ' CTE is empty, so no breeder is excluded. The LEFT JOIN with IS NULL drops a breeder as
      ' soon as any one of its history rows matches. The GROUP BY collapses duplicate rows from
      ' the joins. The category comes from CHS.Categorie, and @AdhCL, @AdhCCBV and @AdhCLCCBV gate
      ' 'CPL', 'CPV' and 'CPLV'.
      Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_masse_AdherentCPB_actif" & Environment.NewLine &
      "      @idEditDeb int," & Environment.NewLine &
      "      @idEditFin int," & Environment.NewLine &
      "      @Departement varchar(3)," & Environment.NewLine &
  "      @SearchMasse bit," & Environment.NewLine &
  "      @SearchPonct bit," & Environment.NewLine &
  "      @CdAnnee Char(2)," & Environment.NewLine &
  "      @AdhCL bit," & Environment.NewLine &
  "      @AdhCCBV bit," & Environment.NewLine &
  "      @AdhHCP bit," & Environment.NewLine &
  "      @AdhCLCCBV bit" & Environment.NewLine &
  "AS" & Environment.NewLine &
  "BEGIN" & Environment.NewLine &
  Environment.NewLine &
  "  -- Création des tables CTE pour sélectionner les éleveurs à faire" & Environment.NewLine &
  "  WITH" & Environment.NewLine &
  "  tmp_EditMasseECB /* Selection des éditions faites */" & Environment.NewLine &
  "  AS (" & Environment.NewLine &
  "      SELECT *" & Environment.NewLine &
  "      FROM ede.EDI_HISTO" & Environment.NewLine &
  "      WHERE ((((TypeEdition=1) AND (@SearchMasse=1)) OR ((TypeEdition=2) AND (@SearchPonct=1)))" & Environment.NewLine &
  "           AND (CdEdition BETWEEN @idEditDeb AND @idEditFin)" & Environment.NewLine &
  "           AND (CdAnnee=@CdAnnee))" & Environment.NewLine &
  "     )," & Environment.NewLine &
  "  tmp_EleveurEditMasseECB /* Mise en relation des éditions avec tous les éléveurs et choix de ceux qui n'ont pas d'édition */" & Environment.NewLine &
  "  AS (" & Environment.NewLine &
  "      SELECT belterex.CHS.CpCheptel," & Environment.NewLine &
  "             belterex.CHS.Cheptel," & Environment.NewLine &
  "             belterex.CHS.Categorie" & Environment.NewLine &
  "      FROM (belterex.CHS" & Environment.NewLine &
  "            INNER JOIN belterex.V_MVT_ELEVEUR_BOVIN_ACTIF" & Environment.NewLine &
  "            ON belterex.CHS.Cheptel = belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel" & Environment.NewLine &
  "           )" & Environment.NewLine &
  "      LEFT JOIN tmp_EditMasseECB" & Environment.NewLine &
  "      ON belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel = tmp_EditMasseECB.NumTiers" & Environment.NewLine &
  "      WHERE ((tmp_EditMasseECB.IDEditHisto Is Null)" & Environment.NewLine &
  "             AND" & Environment.NewLine &
  "             (belterex.CHS.AdhFil=1))" & Environment.NewLine &
  "      GROUP BY belterex.CHS.CpCheptel," & Environment.NewLine &
  "               belterex.CHS.Cheptel," & Environment.NewLine &
  "               belterex.CHS.Categorie" & Environment.NewLine &
  "     )," & Environment.NewLine &
  "  tmp_TiersECB /* Rajour des informations au format <tiers> */" & Environment.NewLine &
  "  AS (" & Environment.NewLine &
  "      SELECT tmp_EleveurEditMasseECB.Categorie," & Environment.NewLine &
  "             belterex.V_CheptelAsTiers_DernierDet.*" & Environment.NewLine &
  "      FROM tmp_EleveurEditMasseECB" & Environment.NewLine &
  "      INNER JOIN belterex.V_CheptelAsTiers_DernierDet" & Environment.NewLine &
  "      ON tmp_EleveurEditMasseECB.Cheptel = belterex.V_CheptelAsTiers_DernierDet.NumTiers" & Environment.NewLine &
  "     )" & Environment.NewLine &
  Environment.NewLine &
  "  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine &
  "  SELECT *" & Environment.NewLine &
  "  FROM tmp_TiersECB" & Environment.NewLine &
  "  WHERE (((Categorie='CPL') AND (@AdhCL=1))" & Environment.NewLine &
  "         OR" & Environment.NewLine &
  "         ((Categorie='CPV') AND (@AdhCCBV=1))" & Environment.NewLine &
  "         OR" & Environment.NewLine &
  "         ((Categorie='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
  "         OR" & Environment.NewLine &
  "         ((Categorie='CPLV') AND (@AdhCLCCBV=1)))" & Environment.NewLine &
  "        AND (NumTiers LIKE @Departement)" & Environment.NewLine &
  "  ORDER BY NumTiers;" & Environment.NewLine &
  Environment.NewLine &
  "END")

      ' Same selection as the CPB variant, without the CHS join and without the AdhFil
      ' requirement. Every active bovine breeder with no matching history row is kept, one row per
      ' Cheptel because of the GROUP BY. The category is read from CategorieCheptelBovin in the
      ' tiers view instead of CHS. Only the four listed codes can pass, each when its flag is 1; a
      ' flag of 0 or NULL excludes that category. @Departement is applied with LIKE as given, so
      ' any wildcard must come from the caller; without one, only an exact NumTiers match passes.
      ' Results are ordered by PaysTiers, then NumTiers.
      Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_masse_bovin_actif" & Environment.NewLine &
      "      @idEditDeb int," & Environment.NewLine &
      "      @idEditFin int," & Environment.NewLine &
      "      @Departement varchar(3)," & Environment.NewLine &
      "      @SearchMasse bit," & Environment.NewLine &
      "      @SearchPonct bit," & Environment.NewLine &
      "      @CdAnnee Char(2)," & Environment.NewLine &
      "      @AdhCL bit," & Environment.NewLine &
      "      @AdhCCBV bit," & Environment.NewLine &
      "      @AdhHCP bit," & Environment.NewLine &
      "      @AdhCLCCBV bit" & Environment.NewLine &
      "AS" & Environment.NewLine &
      "BEGIN" & Environment.NewLine &
      Environment.NewLine &
      "  -- Création des tables CTE pour sélectionner les éleveurs à faire" & Environment.NewLine &
      "  WITH" & Environment.NewLine &
      "  tmp_EditMasseBovin /* Selection des éditions faites */" & Environment.NewLine &
      "  AS (" & Environment.NewLine &
      "      SELECT *" & Environment.NewLine &
      "      FROM ede.EDI_HISTO" & Environment.NewLine &
      "      WHERE ((((TypeEdition=1) AND (@SearchMasse=1)) OR ((TypeEdition=2) AND (@SearchPonct=1)))" & Environment.NewLine &
      "           AND (CdEdition BETWEEN @idEditDeb AND @idEditFin)" & Environment.NewLine &
      "           AND (CdAnnee=@CdAnnee))" & Environment.NewLine &
      "     )," & Environment.NewLine &
      "  tmp_EleveurEditMasseBovin /* Mise en relation des éditions avec tous les éléveurs et choix de ceux qui n'ont pas d'édition */" & Environment.NewLine &
      "  AS (" & Environment.NewLine &
      "      SELECT belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel" & Environment.NewLine &
      "      FROM belterex.V_MVT_ELEVEUR_BOVIN_ACTIF" & Environment.NewLine &
      "      LEFT JOIN tmp_EditMasseBovin" & Environment.NewLine &
      "      ON belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel = tmp_EditMasseBovin.NumTiers" & Environment.NewLine &
      "      WHERE tmp_EditMasseBovin.IdEditHisto Is Null" & Environment.NewLine &
      "      GROUP BY belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel" & Environment.NewLine &
      "     )," & Environment.NewLine &
      "  tmp_TiersSelectionnes /* Récupération des tiers */" & Environment.NewLine &
      "  AS (" & Environment.NewLine &
      "      SELECT belterex.V_CheptelAsTiers_DernierDet.*" & Environment.NewLine &
      "      FROM belterex.V_CheptelAsTiers_DernierDet" & Environment.NewLine &
      "      INNER JOIN tmp_EleveurEditMasseBovin" & Environment.NewLine &
      "      ON belterex.V_CheptelAsTiers_DernierDet.NumTiers = tmp_EleveurEditMasseBovin.Cheptel" & Environment.NewLine &
      "     )" & Environment.NewLine &
      Environment.NewLine &
      "  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine &
      "  SELECT *" & Environment.NewLine &
      "  FROM tmp_TiersSelectionnes" & Environment.NewLine &
      "  WHERE (((CategorieCheptelBovin='CPL') AND (@AdhCL=1))" & Environment.NewLine &
      "         OR" & Environment.NewLine &
      "         ((CategorieCheptelBovin='CPV') AND (@AdhCCBV=1))" & Environment.NewLine &
      "         OR" & Environment.NewLine &
      "         ((CategorieCheptelBovin='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
      "         OR" & Environment.NewLine &
      "         ((CategorieCheptelBovin='CPLV') AND (@AdhCLCCBV=1)))" & Environment.NewLine &
      "        AND (NumTiers LIKE @Departement)" & Environment.NewLine &
      "  ORDER BY PaysTiers, NumTiers;" & Environment.NewLine &
      Environment.NewLine &
      "END")

      ' Replaces the bull-list search. It builds two cutoffs: six months before now for the last
      ' list sent, and @AgeMinimumMois months before now for birth, by negating the month count.
      ' For example, a value of 18 keeps males born more than 18 months ago. For each herd whose
      ' ECB row has no TDFinCon, it counts MVT rows with Sexe '1', no exit date and a birth before
      ' that cutoff. Because the count comes from an inner aggregate, herds with no such male
      ' never appear. The LEFT JOIN adds each herd's latest edition date for @CdEdit, and a herd
      ' is kept when that date is before the six-month cutoff or when it has never received one.
      Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_masse_liste_taureaux_adn" & Environment.NewLine &
      "       @CdEdit int," & Environment.NewLine &
      "       @Departement varchar(3)," & Environment.NewLine &
      "       @AgeMinimumMois int" & Environment.NewLine &
      "AS" & Environment.NewLine &
      "BEGIN" & Environment.NewLine &
      Environment.NewLine &
      "  -- Initialisation de la date limite de la dernière liste envoyée (J - 6 mois)" & Environment.NewLine &
      "  DECLARE @DtLimiteDerniereListe datetime;" & Environment.NewLine &
      "  SELECT @DtLimiteDerniereListe = DATEADD(month,-6,GETDATE());" & Environment.NewLine &
      Environment.NewLine &
      "  -- Initialisation de la date limite de naissance des mâles (J - param)" & Environment.NewLine &
      "  DECLARE @DtLimiteNaissance datetime;" & Environment.NewLine &
      "  SELECT @DtLimiteNaissance = DATEADD(month,@AgeMinimumMois*-1,GETDATE());" & Environment.NewLine &
      Environment.NewLine &
      "  -- Requête d'extraction des cheptels au format <tiers>" & Environment.NewLine &
      "  SELECT belterex.V_CheptelAsTiers_DernierDet.*," & Environment.NewLine &
      "         CheptelsEcbAvecMale.NbMales," & Environment.NewLine &
      "         Edition.LastEditListe" & Environment.NewLine &
      "  FROM ((SELECT belterex.MVT.Cheptel," & Environment.NewLine &
      "               Count(belterex.MVT.Bovin) AS NbMales" & Environment.NewLine &
      "         FROM belterex.MVT" & Environment.NewLine &
      "         INNER JOIN belterex.ECB ON belterex.MVT.Cheptel = belterex.ECB.Cheptel" & Environment.NewLine &
      "         WHERE ((belterex.ECB.TDFinCon Is Null) AND" & Environment.NewLine &
      "                (belterex.MVT.TDNais<@DtLimiteNaissance) AND" & Environment.NewLine &
      "                (belterex.MVT.Sexe='1') AND" & Environment.NewLine &
      "                (belterex.MVT.TDsortie Is Null)" & Environment.NewLine &
      "               )" & Environment.NewLine &
      "         GROUP BY belterex.MVT.Cheptel" & Environment.NewLine &
      "        ) AS CheptelsEcbAvecMale" & Environment.NewLine &
      "        INNER JOIN belterex.V_CheptelAsTiers_DernierDet ON CheptelsEcbAvecMale.Cheptel = belterex.V_CheptelAsTiers_DernierDet.NumTiers" & Environment.NewLine &
      "       )" & Environment.NewLine &
      "  LEFT JOIN (SELECT Max(ede.V_EDI_HISTO.DtHeEdition) AS LastEditListe," & Environment.NewLine &
      "                    ede.V_EDI_HISTO.NumTiers" & Environment.NewLine &
      "             FROM ede.V_EDI_HISTO" & Environment.NewLine &
      "             WHERE (ede.V_EDI_HISTO.CdEdition=@CdEdit)" & Environment.NewLine &
      "             GROUP BY ede.V_EDI_HISTO.NumTiers" & Environment.NewLine &
      "            ) AS Edition" & Environment.NewLine &
      "  ON CheptelsEcbAvecMale.Cheptel = Edition.NumTiers" & Environment.NewLine &
      "  WHERE ((Edition.LastEditListe<@DtLimiteDerniereListe) OR (Edition.LastEditListe IS NULL))" & Environment.NewLine &
      "    AND (belterex.V_CheptelAsTiers_DernierDet.NumTiers LIKE @Departement)" & Environment.NewLine &
      "  ORDER BY belterex.V_CheptelAsTiers_DernierDet.NumTiers;" & Environment.NewLine &
      Environment.NewLine &
      "END")

      ' Replaces the OC breeder search. The history filter matches the other searches. Breeders
      ' come from V_ELEVEURS_OC_ACTIFS with a non-null Indic and are kept only when they have no
      ' matching history row. The next CTE counts V_REPOC_I1_SEUL rows per herd with TDDateFic in
      ' the inclusive date range. Its RIGHT JOIN keeps every remaining breeder. When @OnlyI1SansI2
      ' is 1, only breeders with a count are kept; when it is 0 or NULL, all are kept. For
      ' @BcDefType, the value 'PT' also accepts breeders whose type is NULL. Any other non-null
      ' value needs an exact match, and NULL disables the filter.
      Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_masse_OC_actifs" & Environment.NewLine &
      "      @idEditDeb int," & Environment.NewLine &
      "      @idEditFin int," & Environment.NewLine &
      "      @Departement varchar(3)," & Environment.NewLine &
      "      @SearchMasse bit," & Environment.NewLine &
      "      @SearchPonct bit," & Environment.NewLine &
      "      @CdAnnee Char(2)," & Environment.NewLine &
      "      @BcDefType Char(2)," & Environment.NewLine &
      "      @OnlyI1SansI2 bit," & Environment.NewLine &
      "      @DtDebVerifI1SansI2 datetime," & Environment.NewLine &
      "      @DtFinVerifI1SansI2 datetime" & Environment.NewLine &
      "AS" & Environment.NewLine &
      "BEGIN" & Environment.NewLine &
      Environment.NewLine &
      "  -- Création des tables CTE pour sélectionner les éleveurs à faire" & Environment.NewLine &
      "  WITH" & Environment.NewLine &
      "  tmp_EditMasseOC /* Selection des éditions faites */" & Environment.NewLine &
      "  AS (" & Environment.NewLine &
      "      SELECT *" & Environment.NewLine &
      "      FROM ede.EDI_HISTO" & Environment.NewLine &
      "      WHERE (((@SearchMasse=1 and ede.EDI_HISTO.TypeEdition=1)" & Environment.NewLine &
      "          OR (@SearchPonct=1 and ede.EDI_HISTO.TypeEdition=2))" & Environment.NewLine &
      "         AND (ede.EDI_HISTO.CdEdition BETWEEN @idEditDeb AND @idEDitFin)" & Environment.NewLine &
      "         AND (ede.EDI_HISTO.CdAnnee=@CdAnnee))" & Environment.NewLine &
      "     )," & Environment.NewLine &
      "  tmp_EleveurEditMasseOC /* Mise en relation des éditions avec tous les éléveurs et choix de ceux qui n'ont pas d'édition */" & Environment.NewLine &
      "  AS (" & Environment.NewLine &
      "      SELECT ElevOC.*" & Environment.NewLine &
      "      FROM (SELECT *" & Environment.NewLine &
      "            FROM belterex.V_ELEVEURS_OC_ACTIFS" & Environment.NewLine &
      "            WHERE belterex.V_ELEVEURS_OC_ACTIFS.Indic IS NOT NULL" & Environment.NewLine &
      "           ) AS ElevOC" & Environment.NewLine &
      "      LEFT JOIN tmp_EditMasseOC" & Environment.NewLine &
      "      ON ElevOC.Cheptel = tmp_EditMasseOC.NumTiers" & Environment.NewLine &
      "      WHERE (tmp_EditMasseOC.IdEditHisto IS NULL)" & Environment.NewLine &
      "     )," & Environment.NewLine &
      "  tmp_EleveurAvecI1SansI2  /*Recherche les éleveurs qui ont des commandes I1 sans I2 sur la période */" & Environment.NewLine &
      "  AS (" & Environment.NewLine &
      "      SELECT tmp_EleveurEditMasseOC.*," & Environment.NewLine &
      "             ElevAvecI2.Nb" & Environment.NewLine &
      "      FROM (SELECT Count(*) as Nb," & Environment.NewLine &
      "                   Cheptel" & Environment.NewLine &
      "            FROM belterex.V_REPOC_I1_SEUL" & Environment.NewLine &
      "            WHERE (TDDateFic BETWEEN @DtDebVerifI1SansI2 AND @DtFinVerifI1SansI2)" & Environment.NewLine &
      "            GROUP BY Cheptel" & Environment.NewLine &
      "           ) AS ElevAvecI2" & Environment.NewLine &
      "      RIGHT JOIN tmp_EleveurEditMasseOC" & Environment.NewLine &
      "      ON ElevAvecI2.Cheptel = tmp_EleveurEditMasseOC.Cheptel" & Environment.NewLine &
      "      WHERE ((ElevAvecI2.Nb IS NOT NULL) AND (@OnlyI1SansI2 = 1))" & Environment.NewLine &
      "            OR" & Environment.NewLine &
      "            (@OnlyI1SansI2 = 0) OR (@OnlyI1SansI2 IS NULL)" & Environment.NewLine &
      Environment.NewLine &
      "     )" & Environment.NewLine &
      Environment.NewLine &
      "  -- Lancement de la sélection de la catégorie d'éleveur restant à selectionner" & Environment.NewLine &
      "  SELECT Det.*" & Environment.NewLine &
      "  FROM belterex.V_CheptelAsTiers_DernierDet Det" & Environment.NewLine &
      "  INNER JOIN tmp_EleveurAvecI1SansI2" & Environment.NewLine &
      "  ON Det.NumTiers = tmp_EleveurAvecI1SansI2.Cheptel" & Environment.NewLine &
      "  WHERE ((((@BcDefType='PT') AND ((tmp_EleveurAvecI1SansI2.BcDefType='PT') OR (tmp_EleveurAvecI1SansI2.BcDefType is Null)))" & Environment.NewLine &
      "      OR (((@BcDefType<>'PT') AND (@BcDefType is not Null)) AND (tmp_EleveurAvecI1SansI2.BcDefType=@BcDefType))" & Environment.NewLine &
      "      OR (@BcDefType IS NULL)))" & Environment.NewLine &
      "    AND (Det.NumTiers LIKE @Departement)" & Environment.NewLine &
      "  ORDER BY Det.PaysTiers, Det.NumTiers;" & Environment.NewLine &
      Environment.NewLine &
      "END")

      ' Replaces the pig breeder search. Active pig breeders are joined to CHS on both CpCheptel
      ' and Cheptel, which adds the three Porc columns. They are kept only when no history row
      ' matches on Cheptel, using the same type, range and year rules as the other searches.
      ' @AdhCOPVIAL works as a three-way switch. With 1, only breeders whose AdhCOPVIAL is 1 are
      ' kept. With 0, breeders whose AdhCOPVIAL is 0 or NULL are kept. With NULL, the filter is
      ' ignored. The department pattern applies to NumTiers, and results are ordered by PaysTiers,
      ' then NumTiers.
      Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_masse_porcin_actif" & Environment.NewLine &
      "      @idEditDeb int," & Environment.NewLine &
      "      @idEditFin int," & Environment.NewLine &
      "      @Departement varchar(3)," & Environment.NewLine &
      "      @SearchMasse bit," & Environment.NewLine &
      "      @SearchPonct bit," & Environment.NewLine &
      "      @CdAnnee Char(2)," & Environment.NewLine &
      "      @AdhCOPVIAL bit -- Valeur NULL si on veut ignorer ce critère" & Environment.NewLine &
      "AS" & Environment.NewLine &
      "BEGIN" & Environment.NewLine &
      Environment.NewLine &
      "  -- Création des tables CTE pour sélectionner les éleveurs à faire" & Environment.NewLine &
      "  WITH" & Environment.NewLine &
      "  tmp_EditPorcin /* Sélection des éditions faites */" & Environment.NewLine &
      "  AS (" & Environment.NewLine &
      "      SELECT *" & Environment.NewLine &
      "      FROM ede.EDI_HISTO" & Environment.NewLine &
      "      WHERE ((((TypeEdition=1) AND (@SearchMasse=1)) OR ((TypeEdition=2) AND (@SearchPonct=1)))" & Environment.NewLine &
      "           AND (CdEdition BETWEEN @idEditDeb AND @idEditFin)" & Environment.NewLine &
      "           AND (CdAnnee=@CdAnnee))" & Environment.NewLine &
      "     )," & Environment.NewLine &
      "  tmp_EleveurEditMassePorcin /* Fusion des infos porcines actives et filtre des non édités */" & Environment.NewLine &
      "  AS (" & Environment.NewLine &
      "      SELECT belterex.V_ELEVEURS_PORCINS_ACTIFS.*," & Environment.NewLine &
      "             belterex.CHS.PorcEngr," & Environment.NewLine &
      "             belterex.CHS.PorcNais," & Environment.NewLine &
      "             belterex.CHS.PorcNaisEng," & Environment.NewLine &
      "             tmp_EditPorcin.IDEditHisto" & Environment.NewLine &
      "      FROM (belterex.V_ELEVEURS_PORCINS_ACTIFS" & Environment.NewLine &
      "            INNER JOIN belterex.CHS" & Environment.NewLine &
      "            ON ((belterex.V_ELEVEURS_PORCINS_ACTIFS.CpCheptel=belterex.CHS.CpCheptel) AND (belterex.V_ELEVEURS_PORCINS_ACTIFS.Cheptel=belterex.CHS.Cheptel))" & Environment.NewLine &
      "           )" & Environment.NewLine &
      "      LEFT JOIN tmp_EditPorcin" & Environment.NewLine &
      "      ON belterex.CHS.Cheptel=tmp_EditPorcin.NumTiers" & Environment.NewLine &
      "      WHERE (IdEditHisto IS NULL)" & Environment.NewLine &
      "     )" & Environment.NewLine &
      Environment.NewLine &
      "  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine &
      "  SELECT Chep.*" & Environment.NewLine &
      "  FROM tmp_EleveurEditMassePorcin ChPorc" & Environment.NewLine &
      "  INNER JOIN belterex.V_CheptelAsTiers_DernierDet Chep" & Environment.NewLine &
      "  ON Chep.NumTiers = ChPorc.Cheptel" & Environment.NewLine &
      "  WHERE ((((ChPorc.AdhCOPVIAL=1) AND (@AdhCOPVIAL=1))" & Environment.NewLine &
      "         OR" & Environment.NewLine &
      "         (((ChPorc.AdhCOPVIAL=0) OR (ChPorc.AdhCOPVIAL IS NULL)) AND (@AdhCOPVIAL=0))" & Environment.NewLine &
      "         OR" & Environment.NewLine &
      "         (@AdhCOPVIAL IS NULL)))" & Environment.NewLine &
      "    AND (Chep.NumTiers LIKE @Departement)" & Environment.NewLine &
      "  ORDER BY Chep.PaysTiers, Chep.NumTiers;" & Environment.NewLine &
      Environment.NewLine &
      "END")

      ' Redefines the stock view that the order-form search reads. It returns every ETAT_STOCK_N98
      ' row plus the latest DtHeEdition among editions with CdEdition in the listed set, matched
      ' on NumTiers = Cheptel. The RIGHT JOIN keeps herds with no such edition, and their
      ' DtDernierEnvoiBonCommande is then NULL; the procedure's IS NULL branch counts those herds
      ' as due. WITH SCHEMABINDING needs the two-part names used here and blocks schema changes to
      ' ede.V_EDI_HISTO and stats.ETAT_STOCK_N98 while the view exists.
      Me.EnqueueWithInfo("ALTER VIEW stats.V_ETAT_STOCK_N98" & Environment.NewLine &
"WITH SCHEMABINDING" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT stats.ETAT_STOCK_N98.Cheptel," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.NbTotalBovins," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.NbNaissances12mois," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.NbFemellesPlus1an," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.StockActuel," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.StockEnCommande," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.StockTotal," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.StockPlus2ans," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.TauxStockRestant," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.DtMajMVT," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.DtMajSKB," & Environment.NewLine &
"         DernierBC.DtDernierEnvoiBonCommande" & Environment.NewLine &
"  FROM (SELECT ede.V_EDI_HISTO.NumTiers," & Environment.NewLine &
"               Max(ede.V_EDI_HISTO.DtHeEdition) AS DtDernierEnvoiBonCommande" & Environment.NewLine &
"        FROM ede.V_EDI_HISTO" & Environment.NewLine &
"        WHERE ede.V_EDI_HISTO.CdEdition IN (1,2,3,20001) -- tranche des éditions de bon de commnande bovins" & Environment.NewLine &
"        GROUP BY ede.V_EDI_HISTO.NumTiers" & Environment.NewLine &
"       ) DernierBC" & Environment.NewLine &
"  RIGHT JOIN stats.ETAT_STOCK_N98" & Environment.NewLine &
"  ON DernierBC.NumTiers = stats.ETAT_STOCK_N98.Cheptel;")

      ' Same columns, join and edition-code set as V_ETAT_STOCK_N98, except that TauxStockRestant
      ' is converted to float and exposed as TxStockRestant. Each view holds its own copy of the
      ' latest-order subquery, so changing the code list in one leaves the other unchanged. It is
      ' also schema-bound, with the same two-part naming requirement and the same lock on the
      ' objects it references.
      Me.EnqueueWithInfo("ALTER VIEW stats.V_ETAT_STOCK_N98_For_Access" & Environment.NewLine &
"WITH SCHEMABINDING" & Environment.NewLine &
"AS" & Environment.NewLine &
"  SELECT stats.ETAT_STOCK_N98.Cheptel," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.NbTotalBovins," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.NbNaissances12mois," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.NbFemellesPlus1an," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.StockActuel," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.StockEnCommande," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.StockTotal," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.StockPlus2ans," & Environment.NewLine &
"         CONVERT(float,stats.ETAT_STOCK_N98.TauxStockRestant) AS TxStockRestant," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.DtMajMVT," & Environment.NewLine &
"         stats.ETAT_STOCK_N98.DtMajSKB," & Environment.NewLine &
"         DernierBC.DtDernierEnvoiBonCommande" & Environment.NewLine &
"  FROM (SELECT ede.V_EDI_HISTO.NumTiers," & Environment.NewLine &
"               Max(ede.V_EDI_HISTO.DtHeEdition) AS DtDernierEnvoiBonCommande" & Environment.NewLine &
"        FROM ede.V_EDI_HISTO" & Environment.NewLine &
"        WHERE ede.V_EDI_HISTO.CdEdition IN (1,2,3,20001) -- tranche des éditions de bon de commnande bovins" & Environment.NewLine &
"        GROUP BY ede.V_EDI_HISTO.NumTiers" & Environment.NewLine &
"       ) DernierBC" & Environment.NewLine &
"  RIGHT JOIN stats.ETAT_STOCK_N98" & Environment.NewLine &
"  ON DernierBC.NumTiers = stats.ETAT_STOCK_N98.Cheptel;")


    End Sub

  End Class
End Namespace
