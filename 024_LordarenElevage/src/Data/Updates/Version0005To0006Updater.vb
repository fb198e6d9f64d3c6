' Defines the SQL for one schema update step. It creates a procedure that counts overlapping
' MAT_ABONNEMENT rows and replaces the bodies of three cheptel extraction procedures. The
' constructor hands BaseSqlServerUpdater a worker, a checker and the pair 5 and 6. FillSqlCommands
' then passes each procedure text to EnqueueWithInfo, one call per procedure, in the order
' written. Each string holds a single CREATE or ALTER PROCEDURE because T-SQL requires that
' statement to stand alone in its batch. The three extractions share one pattern: cap the row
' count, build common table expressions, drop cheptels already ordered in
' INTER_SERVICES.dbo.FAC_CDE_COMMANDE, then filter by department pattern and sort.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Imports Lordaren.Elevage.Data

Namespace Lordaren.Elevage.Data.Updates
    ''' <summary>
    ''' Sealed and visible only inside its assembly; beyond the constructor arguments and the
    ''' enqueued SQL, its behaviour comes from BaseSqlServerUpdater. In SQL Server, ALTER PROCEDURE
    ''' fails when the procedure does not exist and CREATE PROCEDURE fails when it already does. So
    ''' when these statements execute, the three extraction procedures must already exist and
    ''' sp_getchevauchement_MAT_ABONNEMENT must not.
    ''' </summary>
    Friend NotInheritable Class Version0005To0006Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so callers need no setup; everything the step needs is fixed in the
        ''' base constructor call.
        ''' </summary>
        Public Sub New()
            ' Passes a worker obtained from EdeDataWorker.NewInstance(), a new EdeDataChecker and
            ' the numbers 5 and 6, which agree with the class name. Version0006To0007Updater
            ' passes the same kinds of worker and checker with 6 and 7, so this step's second
            ' number is that step's first.
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 5, 6)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            'ajout sp_getchevauchement_MAT_ABONNEMENT
            Me.EnqueueWithInfo("CREATE PROCEDURE ede.sp_getchevauchement_MAT_ABONNEMENT" & Environment.NewLine &
                                   "       @IdAbonnement int," & Environment.NewLine &
                                   "       @DtDebAbonnement datetime," & Environment.NewLine &
                                   "       @DtFinAbonnement datetime," & Environment.NewLine &
                                   "       @Cheptel char(8)" & Environment.NewLine &
                                   "AS" & Environment.NewLine &
                                   "BEGIN" & Environment.NewLine &
                                   "     IF (@DtFinAbonnement is Null)" & Environment.NewLine &
                                   "          BEGIN" & Environment.NewLine &
                                   "               SELECT count(*)" & Environment.NewLine &
                                   "               FROM ede.MAT_ABONNEMENT" & Environment.NewLine &
                                   "               WHERE ((IdAbonnement<>@IdAbonnement) AND (NumCheptel=@Cheptel) AND (COSU=0) AND (DtDebAbonnement>=@DtDebAbonnement))" & Environment.NewLine &
                                   "                  OR ((IdAbonnement<>@IdAbonnement) AND (NumCheptel=@Cheptel) AND (COSU=0) AND (DtFinAbonnement>=@DtDebAbonnement))" & Environment.NewLine &
                                   "                  OR ((IdAbonnement<>@IdAbonnement) AND (NumCheptel=@Cheptel) AND (COSU=0) AND (DtFinAbonnement Is Null))" & Environment.NewLine &
                                   "          END" & Environment.NewLine &
                                   "     ELSE" & Environment.NewLine &
                                   "          BEGIN" & Environment.NewLine &
                                   "               SELECT count(*)" & Environment.NewLine &
                                   "               FROM ede.MAT_ABONNEMENT" & Environment.NewLine &
                                   "               WHERE ((IdAbonnement<>@IdAbonnement) AND (NumCheptel=@Cheptel) AND (COSU=0) AND (DtDebAbonnement<=@DtFinAbonnement) AND (DtFinAbonnement>=@DtDebAbonnement))" & Environment.NewLine &
                                   "                  OR ((IdAbonnement<>@IdAbonnement) AND (NumCheptel=@Cheptel) AND (COSU=0) AND (DtDebAbonnement<=@DtFinAbonnement) AND (DtFinAbonnement is null))" & Environment.NewLine &
                                   "          END" & Environment.NewLine &
                                   "END")

            ' A @MaxElev of 0 or null becomes a cap of 100000 rows. tmp_Eleveurs takes each V_ABO
            ' row with CodActif=1 and adds NbBovin through a LEFT JOIN, so a cheptel missing from
            ' V_MVT_ELEVEUR_BOVIN_ACTIF still appears, with a null NbBovin. tmp_Restant
            ' right-joins the orders for @CdAnnee and @CdPrestation and keeps rows with no
            ' IDCommande, dropping cheptels already ordered. The final SELECT matches Cheptel
            ' against @Departement, a LIKE pattern of at most three characters such as '35%', and
            ' sorts by Cheptel before TOP. So @MaxElev=50 returns the 50 lowest matching cheptels,
            ' and a null @Departement returns nothing.
            Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_abonnement_EstElevage" & Environment.NewLine &
                                   "       @CdAnnee Char(2)," & Environment.NewLine &
                                   "       @CdPrestation int," & Environment.NewLine &
                                   "       @Departement varchar(3)," & Environment.NewLine &
                                   "       @MaxElev int" & Environment.NewLine &
                                   "AS" & Environment.NewLine &
                                   "BEGIN" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     WITH" & Environment.NewLine &
                                   "     tmp_Eleveurs /* Table temporaire des éleveurs à facturer */" & Environment.NewLine &
                                   "     AS (" & Environment.NewLine &
                                   "         SELECT belterex.V_ABO.*," & Environment.NewLine &
                                   "                belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.NbBovin" & Environment.NewLine &
                                   "         FROM belterex.V_ABO LEFT JOIN belterex.V_MVT_ELEVEUR_BOVIN_ACTIF" & Environment.NewLine &
                                   "         ON belterex.V_ABO.Cheptel = belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel" & Environment.NewLine &
                                   "         WHERE belterex.V_ABO.CodActif=1" & Environment.NewLine &
                                   "        )," & Environment.NewLine &
                                   "     tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine &
                                   "     AS (" & Environment.NewLine &
                                   "         SELECT tmp_Eleveurs.*," & Environment.NewLine &
                                   "                Commandes.IDCommande" & Environment.NewLine &
                                   "         FROM (SELECT c.IDCommande," & Environment.NewLine &
                                   "                      c.NumTiers" & Environment.NewLine &
                                   "               FROM INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
                                   "               WHERE ((c.CdAnnee=@CdAnnee)" & Environment.NewLine &
                                   "                  AND (c.CdPrestation=@CdPrestation))" & Environment.NewLine &
                                   "              ) AS Commandes" & Environment.NewLine &
                                   "         RIGHT JOIN tmp_Eleveurs ON Commandes.NumTiers = tmp_Eleveurs.Cheptel" & Environment.NewLine &
                                   "         WHERE Commandes.IDCommande Is Null" & Environment.NewLine &
                                   "        )" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     /* Renvoi des données */" & Environment.NewLine &
                                   "     SELECT TOP (@MaxElev)" & Environment.NewLine &
                                   "            tmp_Restant.*" & Environment.NewLine &
                                   "     FROM tmp_Restant" & Environment.NewLine &
                                   "     WHERE (Cheptel LIKE @Departement)" & Environment.NewLine &
                                   "     ORDER BY Cheptel;" & Environment.NewLine &
                                   Environment.NewLine &
                                   "END")

            ' tmp_Eleveurs keeps TMP_ULTYCO rows that start on or before @DtFinMois and have
            ' either no DAFICL or a DAFICL on or after that date. With @DtFinMois=2021-03-31, a
            ' row from 2021-03-15 with no end is kept and a row ending 2021-03-30 is dropped.
            ' tmp_Controle finds each cheptel's latest V_REFLETS DatCtle up to @DtFinMois, then
            ' joins back on cheptel and date to fetch TroupNbVP. Two controls on that date give
            ' the cheptel two rows, and a cheptel with no control keeps null values. tmp_Restant
            ' copies @MoisCl and @DtFinMois into each row and drops cheptels ordered for that
            ' year, prestation and month.
            Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_Controle_Laitier" & Environment.NewLine &
                                   "       @CdAnnee Char(2)," & Environment.NewLine &
                                   "       @CdPrestation int," & Environment.NewLine &
                                   "       @Departement varchar(3)," & Environment.NewLine &
                                   "       @MaxElev int," & Environment.NewLine &
                                   "       @MoisCl char(6)," & Environment.NewLine &
                                   "       @DtFinMois datetime" & Environment.NewLine &
                                   "AS" & Environment.NewLine &
                                   "BEGIN" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     WITH" & Environment.NewLine &
                                   "     tmp_Eleveurs /* Table temporaire des éleveurs actif en fin de mois à facturer */" & Environment.NewLine &
                                   "     AS (" & Environment.NewLine &
                                   "         SELECT belterex.TMP_ULTYCO.Cheptel," & Environment.NewLine &
                                   "                belterex.TMP_ULTYCO.NACOCL AS NatureControle," & Environment.NewLine &
                                   "                belterex.TMP_ULTYCO.REMESU AS ResponsableMesure," & Environment.NewLine &
                                   "                belterex.TMP_ULTYCO.TROBCL AS NbTraiteObserve," & Environment.NewLine &
                                   "                belterex.TMP_ULTYCO.FRPACL AS FrequencePassage," & Environment.NewLine &
                                   "                belterex.TMP_ULTYCO.SECHCL AS SecteurCl," & Environment.NewLine &
                                   "                belterex.TMP_ULTYCO.PRROTR AS PresenceRobot" & Environment.NewLine &
                                   "         FROM belterex.TMP_ULTYCO" & Environment.NewLine &
                                   "         WHERE ((belterex.TMP_ULTYCO.DACOCL<=@DtFinMois)" & Environment.NewLine &
                                   "            AND (belterex.TMP_ULTYCO.DAFICL Is Null))" & Environment.NewLine &
                                   "            OR ((belterex.TMP_ULTYCO.DACOCL<=@DtFinMois)" & Environment.NewLine &
                                   "            AND (belterex.TMP_ULTYCO.DAFICL>=@DtFinMois))" & Environment.NewLine &
                                   "        )," & Environment.NewLine &
                                   "     tmp_Controle /* Création de la table temporaire complétée du dernier contrôle */" & Environment.NewLine &
                                   "     AS (" & Environment.NewLine &
                                   "         SELECT tmp_Eleveurs.*," & Environment.NewLine &
                                   "                DernierControle.DatCtle," & Environment.NewLine &
                                   "                DernierControle.TroupNbVP" & Environment.NewLine &
                                   "         FROM tmp_Eleveurs" & Environment.NewLine &
                                   "              LEFT JOIN (SELECT belterex.V_REFLETS.NumCheptel," & Environment.NewLine &
                                   "                                belterex.V_REFLETS.DatCtle," & Environment.NewLine &
                                   "                                belterex.V_REFLETS.TroupNbVP" & Environment.NewLine &
                                   "                         FROM (SELECT belterex.V_REFLETS.NumCheptel," & Environment.NewLine &
                                   "                                      Max(belterex.V_REFLETS.DatCtle) AS MaxDeDatCtle" & Environment.NewLine &
                                   "                               FROM belterex.V_REFLETS" & Environment.NewLine &
                                   "                               WHERE belterex.V_REFLETS.DatCtle<=@DtFinMois" & Environment.NewLine &
                                   "                               GROUP BY belterex.V_REFLETS.NumCheptel) AS MaxControle" & Environment.NewLine &
                                   "                         INNER JOIN belterex.V_REFLETS" & Environment.NewLine &
                                   "                         ON (MaxControle.MaxDeDatCtle = belterex.V_REFLETS.DatCtle) AND (MaxControle.NumCheptel = belterex.V_REFLETS.NumCheptel)) AS DernierControle" & Environment.NewLine &
                                   "              ON tmp_Eleveurs.Cheptel = DernierControle.NumCheptel" & Environment.NewLine &
                                   "        )," & Environment.NewLine &
                                   "     tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine &
                                   "     AS (" & Environment.NewLine &
                                   "         SELECT tmp_Controle.*," & Environment.NewLine &
                                   "                @MoisCl AS MoisCl," & Environment.NewLine &
                                   "                @DtFinMois AS DtFinMois," & Environment.NewLine &
                                   "                Commandes.IDCommande" & Environment.NewLine &
                                   "         FROM (SELECT c.IDCommande," & Environment.NewLine &
                                   "                      c.NumTiers" & Environment.NewLine &
                                   "               FROM INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
                                   "               WHERE ((c.CdAnnee=@CdAnnee)" & Environment.NewLine &
                                   "                  AND (c.CdPrestation=@CdPrestation)" & Environment.NewLine &
                                   "                  AND (c.MoisCL=@MoisCl))" & Environment.NewLine &
                                   "              ) AS Commandes" & Environment.NewLine &
                                   "         RIGHT JOIN tmp_Controle ON Commandes.NumTiers = tmp_Controle.Cheptel" & Environment.NewLine &
                                   "         WHERE Commandes.IDCommande Is Null" & Environment.NewLine &
                                   "        )" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     /* Renvoi des données */" & Environment.NewLine &
                                   "     SELECT TOP (@MaxElev)" & Environment.NewLine &
                                   "            tmp_Restant.*" & Environment.NewLine &
                                   "     FROM tmp_Restant" & Environment.NewLine &
                                   "     WHERE (Cheptel LIKE @Departement)" & Environment.NewLine &
                                   "     ORDER BY Cheptel;" & Environment.NewLine &
                                   Environment.NewLine &
                                   "END")

            ' Through inner joins, a cheptel must appear in V_MVT_ELEVEUR_BOVIN_ACTIF, ECB and
            ' CHS, while UL is left-joined on ECB.Cheptel = UL.CheptelIPG. A row is kept when its
            ' ECB row has no TDFinCon and either UL.DatCrea is null or UL.DatCes is set. A cheptel
            ' with no UL row passes, since its DatCrea is then null. Cheptel is renamed
            ' NumCheptel, so the order anti-join, the LIKE filter and the sort all use that name.
            ' tmp_FiltreCategorie keeps only categories whose bit is 1: @AdhCPL=1 with the other
            ' three 0 returns CPL rows only, and any other Categorie value is never returned.
            Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_ECB" & Environment.NewLine &
                                   "       @CdAnnee Char(2)," & Environment.NewLine &
                                   "       @AdhCPL bit," & Environment.NewLine &
                                   "       @AdhCPV bit," & Environment.NewLine &
                                   "       @AdhHCP bit," & Environment.NewLine &
                                   "       @AdhCPLV bit," & Environment.NewLine &
                                   "       @CdPrestation int," & Environment.NewLine &
                                   "       @Departement varchar(3)," & Environment.NewLine &
                                   "       @MaxElev int" & Environment.NewLine &
                                   "AS" & Environment.NewLine &
                                   "BEGIN" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     WITH" & Environment.NewLine &
                                   "     tmp_Eleveurs /* Table temporaire des éleveurs à facturer */" & Environment.NewLine &
                                   "     AS (" & Environment.NewLine &
                                   "         SELECT belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel AS NumCheptel," & Environment.NewLine &
                                   "                belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.NbBovin," & Environment.NewLine &
                                   "                belterex.ECB.TDDebCon AS DtDebECB," & Environment.NewLine &
                                   "                belterex.ECB.TDFinCon AS DtFinECB," & Environment.NewLine &
                                   "                belterex.UL.DatCrea AS DtDebCL," & Environment.NewLine &
                                   "                belterex.UL.DatCes AS DtFinCL," & Environment.NewLine &
                                   "                belterex.CHS.AdhFil," & Environment.NewLine &
                                   "                belterex.CHS.AdhCCBV," & Environment.NewLine &
                                   "                belterex.CHS.AdhCL," & Environment.NewLine &
                                   "                belterex.CHS.Categorie" & Environment.NewLine &
                                   "        FROM belterex.V_MVT_ELEVEUR_BOVIN_ACTIF" & Environment.NewLine &
                                   "        INNER JOIN ((belterex.ECB LEFT JOIN belterex.UL ON belterex.ECB.Cheptel = belterex.UL.CheptelIPG)" & Environment.NewLine &
                                   "        INNER JOIN belterex.CHS ON belterex.ECB.Cheptel = belterex.CHS.Cheptel) ON belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel = belterex.CHS.Cheptel" & Environment.NewLine &
                                   "        WHERE ((belterex.ECB.TDFinCon Is Null)" & Environment.NewLine &
                                   "           AND (belterex.UL.DatCrea Is Null))" & Environment.NewLine &
                                   "           OR ((belterex.ECB.TDFinCon Is Null)" & Environment.NewLine &
                                   "           AND (belterex.UL.DatCes Is Not Null))" & Environment.NewLine &
                                   "        )," & Environment.NewLine &
                                   "     tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine &
                                   "     AS (" & Environment.NewLine &
                                   "         SELECT tmp_Eleveurs.*," & Environment.NewLine &
                                   "                Commandes.IDCommande" & Environment.NewLine &
                                   "         FROM (SELECT c.IDCommande," & Environment.NewLine &
                                   "                      c.NumTiers" & Environment.NewLine &
                                   "               FROM INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
                                   "               WHERE ((c.CdAnnee=@CdAnnee)" & Environment.NewLine &
                                   "                  AND (c.CdPrestation=@CdPrestation))" & Environment.NewLine &
                                   "              ) AS Commandes" & Environment.NewLine &
                                   "         RIGHT JOIN tmp_Eleveurs ON Commandes.NumTiers = tmp_Eleveurs.NumCheptel" & Environment.NewLine &
                                   "         WHERE Commandes.IDCommande Is Null" & Environment.NewLine &
                                   "        )," & Environment.NewLine &
                                   "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
                                   "     AS (" & Environment.NewLine &
                                   "         SELECT *" & Environment.NewLine &
                                   "         FROM tmp_Restant" & Environment.NewLine &
                                   "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                                   "               OR" & Environment.NewLine &
                                   "               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                                   "               OR" & Environment.NewLine &
                                   "               ((Categorie='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
                                   "               OR" & Environment.NewLine &
                                   "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
                                   "        )" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     /* Renvoi des données */" & Environment.NewLine &
                                   "     SELECT TOP (@MaxElev)" & Environment.NewLine &
                                   "            tmp_FiltreCategorie.*" & Environment.NewLine &
                                   "     FROM tmp_FiltreCategorie" & Environment.NewLine &
                                   "     WHERE (NumCheptel LIKE @Departement)" & Environment.NewLine &
                                   "     ORDER BY NumCheptel;" & Environment.NewLine &
                                   Environment.NewLine &
                                   "END")

        End Sub

    End Class
End Namespace
