' Queues the SQL Server statements that redefine two ede search procedures and drop a third, for
' the updater built with the pair 7 and 8. The class supplies only statement text: the constructor
' hands the base updater a new worker and checker, and FillSqlCommands enqueues the commands for
' the base class to use. Both redefined procedures narrow a candidate set through a chain of CTEs
' and join the surviving herds to belterex.V_CheptelAsTiers_DernierDet. They then keep rows whose
' category is CPL, CPV, HCP or CPLV with that category's flag at 1, and whose NumTiers matches
' @Departement through LIKE, so '35%' keeps numbers starting with 35.
Imports GallaTor.Data

Namespace Lordaren.Elevage.Data.Updates
    ''' <summary>
    ''' Friend and NotInheritable, so only code in this assembly can create it and nothing can
    ''' override its command list; all behaviour beyond the SQL text comes from the inherited SQL
    ''' Server updater.
    ''' </summary>
    Friend NotInheritable Class Version0007To0008Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater
        ''' <summary>
        ''' Takes no arguments, so every instance is set up the same way, each with its own new data
        ''' worker and checker.
        ''' </summary>
        Public Sub New()
            ' The arguments are positional: 7 then 8 match the version pair in the class name, and
            ' the 8-to-9 updater passes 8 then 9 in the same slots, so keep that order when adding
            ' a step.
            MyBase.New(
                EdeDataWorker.NewInstance(),
                New EdeDataChecker(),
                7,
                8
            )
        End Sub


        ''' <summary>
        ''' Queues, in order, the new bull search, the drop of an older procedure and the new herd
        ''' search; ALTER PROCEDURE fails on SQL Server unless the procedure already exists. In the
        ''' bull search, bulls from stats.TAUREAUX_POTENTIELS pass five CTE stages in turn: CPB
        ''' status of the holding herd, minimum age, CPB and IPG offspring counts, then genetic
        ''' reference. Each switch, reset from null to 0, lets its stage keep every row, but the CHS
        ''' inner join in the first stage always drops bulls whose presence herd has no CHS row.
        ''' BETWEEN is inclusive, so Min 2 and Max 5 keep counts 2 to 5, and a null bound with its
        ''' switch on keeps none.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' With @AgeMinimumMois 18, the limit is GETDATE() moved back 18 months, time of day
            ' included; a null age with the test on leaves the limit null and no bull passes. The
            ' semicolon ending that IF is required because WITH must open a new statement.
            ' Surviving bulls are grouped per herd and CHS category. A herd then stays if it has
            ' no V_EDI_HISTO row with code @CdEdit, or if its latest such row is strictly earlier
            ' than @DtMaxDernierEnvoi; a null cut-off keeps only herds never edited. The
            ' NbTaureaux count is not carried into the tiers rows returned.
            Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_cherche_edit_masse_liste_taureaux_adn" & Environment.NewLine &
"       @CdEdit int," & Environment.NewLine &
"       @DtMaxDernierEnvoi datetime," & Environment.NewLine &
"       @Departement varchar(3)," & Environment.NewLine &
"       @AdhCL bit," & Environment.NewLine &
"       @AdhCCBV bit," & Environment.NewLine &
"       @AdhHCP bit," & Environment.NewLine &
"       @AdhCLCCBV bit," & Environment.NewLine &
"       @bTestCheptelCPB bit," & Environment.NewLine &
"       @CheptelCPB bit," & Environment.NewLine &
"       @bTestAgeMinimumMois bit," & Environment.NewLine &
"       @AgeMinimumMois int," & Environment.NewLine &
"       @bTestNbDescendantsCPB bit," & Environment.NewLine &
"       @MinNbDescendantsCPB int," & Environment.NewLine &
"       @MaxNbDescendantsCPB int," & Environment.NewLine &
"       @bTestNbDescendantsIPG bit," & Environment.NewLine &
"       @MinNbDescendantsIPG int," & Environment.NewLine &
"       @MaxNbDescendantsIPG int," & Environment.NewLine &
"       @bTestAvecRefGen bit," & Environment.NewLine &
"       @AvecRefGen bit" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine &
Environment.NewLine &
"  -- Initialisation des valeurs nulles" & Environment.NewLine &
"  IF (@AdhCL IS NULL) SET @AdhCL=0;" & Environment.NewLine &
"  IF (@AdhCCBV IS NULL) SET @AdhCCBV=0;" & Environment.NewLine &
"  IF (@AdhHCP IS NULL) SET @AdhHCP=0;" & Environment.NewLine &
"  IF (@AdhCLCCBV IS NULL) SET @AdhCLCCBV=0;" & Environment.NewLine &
"  IF (@bTestCheptelCPB IS NULL) SET @bTestCheptelCPB=0;" & Environment.NewLine &
"  IF (@bTestAgeMinimumMois IS NULL) SET @bTestAgeMinimumMois=0;" & Environment.NewLine &
"  IF (@bTestNbDescendantsCPB IS NULL) SET @bTestNbDescendantsCPB=0;" & Environment.NewLine &
"  IF (@bTestNbDescendantsIPG IS NULL) SET @bTestNbDescendantsIPG=0;" & Environment.NewLine &
"  IF (@bTestAvecRefGen IS NULL) SET @bTestAvecRefGen=0;" & Environment.NewLine &
"  IF (@AvecRefGen IS NULL) SET @AvecRefGen=0;" & Environment.NewLine &
Environment.NewLine &
"  -- Initialisation de la date limite de naissance des mâles (J - param)" & Environment.NewLine &
"  DECLARE @DtLimiteNaissance datetime;" & Environment.NewLine &
"  IF (@bTestAgeMinimumMois=1) SELECT @DtLimiteNaissance = DATEADD(month,@AgeMinimumMois*-1,GETDATE());" & Environment.NewLine &
Environment.NewLine &
"  -- Tables CTE d'extraction" & Environment.NewLine &
"  WITH" & Environment.NewLine &
"  tmp_TaureauxCPB /* On recherche tous les taureaux en fonction du statut CPB du cheptel détenteur */" & Environment.NewLine &
"  AS (" & Environment.NewLine &
"      SELECT tx.*," & Environment.NewLine &
"             c.Categorie" & Environment.NewLine &
"      FROM stats.TAUREAUX_POTENTIELS tx" & Environment.NewLine &
"      INNER JOIN belterex.CHS c" & Environment.NewLine &
"      ON (tx.CpCheptelPresence=c.CpCheptel) AND (tx.NumCheptelPresence=c.Cheptel)" & Environment.NewLine &
"      WHERE (" & Environment.NewLine &
"             ((@bTestCheptelCPB=1) AND (c.AdhFil=@CheptelCPB))" & Environment.NewLine &
"             OR" & Environment.NewLine &
"             (@bTestCheptelCPB=0)" & Environment.NewLine &
"            )" & Environment.NewLine &
"     )," & Environment.NewLine &
"  tmp_Taureaux_Age /* On recherche tous les taureaux d'un certain age */" & Environment.NewLine &
"  AS (" & Environment.NewLine &
"      SELECT *" & Environment.NewLine &
"      FROM tmp_TaureauxCPB" & Environment.NewLine &
"      WHERE (" & Environment.NewLine &
"             ((@bTestAgeMinimumMois=1) AND (DtNaissance<=@DtLimiteNaissance))" & Environment.NewLine &
"             OR" & Environment.NewLine &
"             (@bTestAgeMinimumMois=0)" & Environment.NewLine &
"            )" & Environment.NewLine &
"     )," & Environment.NewLine &
"  tmp_Taureaux_VeauxCPB /* On recherche tous les taureaux avec un certain nombre de veaux CPB */" & Environment.NewLine &
"  AS (" & Environment.NewLine &
"      SELECT *" & Environment.NewLine &
"      FROM tmp_Taureaux_Age" & Environment.NewLine &
"      WHERE (" & Environment.NewLine &
"             ((@bTestNbDescendantsCPB=1) AND (NbDescendantsCPB BETWEEN @MinNbDescendantsCPB AND @MaxNbDescendantsCPB))" & Environment.NewLine &
"             OR" & Environment.NewLine &
"             (@bTestNbDescendantsCPB=0)" & Environment.NewLine &
"            )" & Environment.NewLine &
"     )," & Environment.NewLine &
"  tmp_Taureaux_VeauxIPG /* On recherche tous les taureaux avec un certain nombre de veaux IPG */" & Environment.NewLine &
"  AS (" & Environment.NewLine &
"      SELECT *" & Environment.NewLine &
"      FROM tmp_Taureaux_VeauxCPB" & Environment.NewLine &
"      WHERE (" & Environment.NewLine &
"             ((@bTestNbDescendantsIPG=1) AND (NbDescendantsIPG BETWEEN @MinNbDescendantsIPG AND @MaxNbDescendantsIPG))" & Environment.NewLine &
"             OR" & Environment.NewLine &
"             (@bTestNbDescendantsIPG=0)" & Environment.NewLine &
"            )" & Environment.NewLine &
"     )," & Environment.NewLine &
"  tmp_Taureaux_RefGen /* On recherche tous les taureaux en fonction de la référence génétique */" & Environment.NewLine &
"  AS (" & Environment.NewLine &
"      SELECT *" & Environment.NewLine &
"      FROM tmp_Taureaux_VeauxIPG" & Environment.NewLine &
"      WHERE (" & Environment.NewLine &
"             ((@bTestAvecRefGen=1)" & Environment.NewLine &
"              AND" & Environment.NewLine &
"              (" & Environment.NewLine &
"               ((@AvecRefGen=0) AND (DernRefGen IS NULL))" & Environment.NewLine &
"               OR" & Environment.NewLine &
"               ((@AvecRefGen=1) AND (DernRefGen IS NOT NULL))" & Environment.NewLine &
"              )" & Environment.NewLine &
"             )" & Environment.NewLine &
"             OR" & Environment.NewLine &
"             (@bTestAvecRefGen=0)" & Environment.NewLine &
"            )" & Environment.NewLine &
"     )," & Environment.NewLine &
"  tmp_Cheptels /* On regroupe les taureaux sélectionnés par cheptel */" & Environment.NewLine &
"  AS (" & Environment.NewLine &
"      SELECT CpCheptelPresence AS CpCheptel," & Environment.NewLine &
"             NumCheptelPresence AS NumCheptel," & Environment.NewLine &
"             Categorie," & Environment.NewLine &
"             COUNT(NumBovin) AS NbTaureaux" & Environment.NewLine &
"      FROM tmp_Taureaux_RefGen" & Environment.NewLine &
"      GROUP BY CpCheptelPresence, NumCheptelPresence, Categorie" & Environment.NewLine &
"     )," & Environment.NewLine &
"  tmp_CheptelsEdit /* On selectionne les cheptels par rapport à la derniere édition */" & Environment.NewLine &
"  AS (" & Environment.NewLine &
"      SELECT c.*" & Environment.NewLine &
"      FROM tmp_Cheptels c" & Environment.NewLine &
"      LEFT JOIN (SELECT MAX(e.DtHeEdition) AS LastEditListe," & Environment.NewLine &
"                        e.CpTiers," & Environment.NewLine &
"                        e.NumTiers" & Environment.NewLine &
"                 FROM ede.V_EDI_HISTO e" & Environment.NewLine &
"                 WHERE (e.CdEdition=@CdEdit)" & Environment.NewLine &
"                 GROUP BY e.CpTiers, e.NumTiers" & Environment.NewLine &
"                ) AS ed" & Environment.NewLine &
"      ON (c.CpCheptel = ed.CpTiers) AND (c.NumCheptel = ed.NumTiers)" & Environment.NewLine &
"      WHERE ((ed.LastEditListe<@DtMaxDernierEnvoi) OR (ed.LastEditListe IS NULL))" & Environment.NewLine &
"     )," & Environment.NewLine &
"  tmp_TiersSelectionnes /* Récupération des tiers */" & Environment.NewLine &
"  AS (" & Environment.NewLine &
"      SELECT ti.*," & Environment.NewLine &
"             c.Categorie" & Environment.NewLine &
"      FROM belterex.V_CheptelAsTiers_DernierDet ti" & Environment.NewLine &
"      INNER JOIN tmp_CheptelsEdit c" & Environment.NewLine &
"      ON ((ti.PaysTiers = c.CpCheptel) AND (ti.NumTiers = c.NumCheptel))" & Environment.NewLine &
"     )" & Environment.NewLine &
Environment.NewLine &
"  -- Renvoi de la sélection filtrée pour la catégorie d'éleveur choisie" & Environment.NewLine &
"  SELECT *" & Environment.NewLine &
"  FROM tmp_TiersSelectionnes" & Environment.NewLine &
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


            ' Queued second, between the two ALTERs. Neither ALTER text in this method calls the
            ' dropped procedure, so its place in the queue leaves both new bodies unchanged.
            Me.EnqueueDropProcedure("ede.sp_cherche_edit_masse_AdherentCPB_actif", True)


            ' A herd is a candidate when it is in belterex.V_MVT_ELEVEUR_BOVIN_ACTIF and has no
            ' EDI_HISTO row of the chosen kinds in year @CdAnnee with a code from @idEditDeb to
            ' @idEditFin inclusive. The kinds are type 1 for @SearchMasse and type 2 for
            ' @SearchPonct; with both flags 0 no edition matches, so every active herd stays in.
            ' Herds are matched to editions on number alone and given country 'FR' for the later
            ' joins. GROUP BY keeps one row per herd when the view lists it more than once. Unlike
            ' the bull search, null switches are not reset: a null @bTestCheptelCPB returns no
            ' rows, and a null category flag leaves that category out.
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
"      @AdhCLCCBV bit," & Environment.NewLine &
"      @bTestCheptelCPB bit," & Environment.NewLine &
"      @CheptelCPB bit" & Environment.NewLine &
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
"  tmp_EleveurActifs /* Mise en relation des éditions avec tous les éléveurs et choix de ceux qui n'ont pas d'édition */" & Environment.NewLine &
"  AS (" & Environment.NewLine &
"      SELECT m.Cheptel," & Environment.NewLine &
"             'FR' AS CpCheptel" & Environment.NewLine &
"      FROM belterex.V_MVT_ELEVEUR_BOVIN_ACTIF m" & Environment.NewLine &
"      LEFT JOIN tmp_EditMasseBovin e" & Environment.NewLine &
"      ON m.Cheptel = e.NumTiers" & Environment.NewLine &
"      WHERE e.IdEditHisto Is Null" & Environment.NewLine &
"      GROUP BY m.Cheptel" & Environment.NewLine &
"     )," & Environment.NewLine &
"  tmp_EleveurCpb /* Recherche sur le critère adhésion CPB */" & Environment.NewLine &
"  AS (" & Environment.NewLine &
"      SELECT e.*" & Environment.NewLine &
"      FROM belterex.CHS c" & Environment.NewLine &
"      INNER JOIN tmp_EleveurActifs e" & Environment.NewLine &
"      ON ((c.CpCheptel = e.CpCheptel) AND (c.Cheptel = e.Cheptel))" & Environment.NewLine &
"      WHERE (" & Environment.NewLine &
"             ((@bTestCheptelCPB=1) AND (c.AdhFil=@CheptelCPB))" & Environment.NewLine &
"             OR" & Environment.NewLine &
"             (@bTestCheptelCPB=0)" & Environment.NewLine &
"            )" & Environment.NewLine &
"     )," & Environment.NewLine &
"  tmp_TiersSelectionnes /* Récupération des tiers */" & Environment.NewLine &
"  AS (" & Environment.NewLine &
"      SELECT c.*" & Environment.NewLine &
"      FROM belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine &
"      INNER JOIN tmp_EleveurCpb e" & Environment.NewLine &
"      ON ((c.PaysTiers = e.CpCheptel) AND (c.NumTiers = e.Cheptel))" & Environment.NewLine &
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

        End Sub

    End Class
End Namespace
