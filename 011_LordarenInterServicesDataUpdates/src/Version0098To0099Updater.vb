Option Explicit On
Option Infer Off

Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' This upgrade step only adds stored procedures; it changes no table.
    ''' </summary>
    Friend NotInheritable Class Version0098To0099Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' The class holds no fields of its own. A worker from InterServicesDataWorker.NewInstance
        ''' and a new InterServicesDataChecker are handed straight to BaseSqlServerUpdater, so the
        ''' nine CREATE PROCEDURE texts queued in FillSqlCommands are all this type adds. Each of
        ''' those texts creates a procedure and does not alter one. If any of the nine names already
        ''' exists where the batches run, that CREATE PROCEDURE fails, because SQL Server rejects a
        ''' procedure name already in use in the schema.
        ''' </summary>
        Public Sub New()
            ' 98 and 99 are the schema versions this step moves from and to.
            MyBase.New(InterServicesDataWorker.NewInstance, _
                       New InterServicesDataChecker, _
                       98, 99)
        End Sub

        ''' <summary>
        ''' Each CREATE PROCEDURE is queued on its own because it must be the only statement in its
        ''' batch.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' A farm qualifies when its web subscription covers @DtActif: started on or before it,
            ' and with no end or an end after it.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_extract_cheptel_for_abonnement_EstElevage" & Environment.NewLine & _
                               "      @CdAnnee Char(2)," & Environment.NewLine & _
                               "      @CdPrestation int," & Environment.NewLine & _
                               "      @Departement varchar(3)," & Environment.NewLine & _
                               "      @MaxElev int," & Environment.NewLine & _
                               "      @DtActif datetime" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & Environment.NewLine & _
                               "    IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine & Environment.NewLine & _
                               "    WITH" & Environment.NewLine & _
                               "    tmp_Eleveurs /* Table temporaire des éleveurs à facturer */" & Environment.NewLine & _
                               "    AS (" & Environment.NewLine & _
                               "        SELECT a.*," & Environment.NewLine & _
                               "               m.NbBovin" & Environment.NewLine & _
                               "        FROM EDE.belterex.V_ABO a" & Environment.NewLine & _
                               "        LEFT JOIN EDE.belterex.V_MVT_ELEVEUR_BOVIN_ACTIF m" & Environment.NewLine & _
                               "        ON a.Cheptel = m.Cheptel" & Environment.NewLine & _
                               "        WHERE ((a.DtDebWebBovin<=@DtActif) AND ((a.DtFinWebBovin IS NULL) OR (a.DtFinWebBovin>@DtActif)))" & Environment.NewLine & _
                               "       )," & Environment.NewLine & _
                               "    tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine & _
                               "    AS (" & Environment.NewLine & _
                               "        SELECT tmp_Eleveurs.*," & Environment.NewLine & _
                               "               Commandes.IDCommande" & Environment.NewLine & _
                               "        FROM (SELECT c.IDCommande," & Environment.NewLine & _
                               "                     c.NumTiers" & Environment.NewLine & _
                               "              FROM dbo.FAC_CDE_COMMANDE c" & Environment.NewLine & _
                               "              WHERE ((c.CdAnnee=@CdAnnee)" & Environment.NewLine & _
                               "                 AND (c.CdPrestation=@CdPrestation))" & Environment.NewLine & _
                               "             ) AS Commandes" & Environment.NewLine & _
                               "        RIGHT JOIN tmp_Eleveurs ON Commandes.NumTiers = tmp_Eleveurs.Cheptel" & Environment.NewLine & _
                               "        WHERE Commandes.IDCommande Is Null" & Environment.NewLine & _
                               "       )" & Environment.NewLine & Environment.NewLine & _
                               "    /* Renvoi des données */" & Environment.NewLine & _
                               "    SELECT TOP (@MaxElev)" & Environment.NewLine & _
                               "           tmp_Restant.*" & Environment.NewLine & _
                               "    FROM tmp_Restant" & Environment.NewLine & _
                               "    WHERE (Cheptel LIKE @Departement)" & Environment.NewLine & _
                               "    ORDER BY Cheptel;" & Environment.NewLine & Environment.NewLine & _
                               "END")

            ' A farm is active at month end when DACOCL <= @DtFinMois and DAFICL is null or on or
            ' after @DtFinMois. The two OR branches share the DACOCL test, so a period ending
            ' exactly at @DtFinMois still counts.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_extract_cheptel_for_Controle_Laitier_2008" & Environment.NewLine & _
                               "       @CdAnnee Char(2)," & Environment.NewLine & _
                               "       @CdPrestation int," & Environment.NewLine & _
                               "       @Departement varchar(3)," & Environment.NewLine & _
                               "       @MaxElev int," & Environment.NewLine & _
                               "       @MoisCl char(6)," & Environment.NewLine & _
                               "       @DtFinMois datetime" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & Environment.NewLine & _
                               "     IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine & Environment.NewLine & _
                               "     WITH" & Environment.NewLine & _
                               "     tmp_Eleveurs /* Table temporaire des éleveurs actif en fin de mois à facturer */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT Cheptel," & Environment.NewLine & _
                               "                NACOCL AS NatureControle," & Environment.NewLine & _
                               "                REMESU AS ResponsableMesure," & Environment.NewLine & _
                               "                TROBCL AS NbTraiteObserve," & Environment.NewLine & _
                               "                FRPACL AS FrequencePassage," & Environment.NewLine & _
                               "                SECHCL AS SecteurCl," & Environment.NewLine & _
                               "                PRROTR AS PresenceRobot" & Environment.NewLine & _
                               "         FROM EDE.belterex.ULTYCO" & Environment.NewLine & _
                               "         WHERE ((DACOCL<=@DtFinMois)" & Environment.NewLine & _
                               "            AND (DAFICL Is Null))" & Environment.NewLine & _
                               "            OR ((DACOCL<=@DtFinMois)" & Environment.NewLine & _
                               "            AND (DAFICL>=@DtFinMois))" & Environment.NewLine & _
                               "        )," & Environment.NewLine & _
                               "     tmp_Controle /* Création de la table temporaire complétée du dernier contrôle */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT tmp_Eleveurs.*," & Environment.NewLine & _
                               "                DernierControle.DatCtle," & Environment.NewLine & _
                               "                DernierControle.TroupNbVP" & Environment.NewLine & _
                               "         FROM tmp_Eleveurs" & Environment.NewLine & _
                               "              LEFT JOIN (SELECT r.NumCheptel," & Environment.NewLine & _
                               "                                r.DatCtle," & Environment.NewLine & _
                               "                                r.TroupNbVP" & Environment.NewLine & _
                               "                         FROM (SELECT NumCheptel," & Environment.NewLine & _
                               "                                      Max(DatCtle) AS MaxDeDatCtle" & Environment.NewLine & _
                               "                               FROM EDE.belterex.V_REFLETS" & Environment.NewLine & _
                               "                               WHERE DatCtle<=@DtFinMois" & Environment.NewLine & _
                               "                               GROUP BY NumCheptel) AS MaxControle" & Environment.NewLine & _
                               "                         INNER JOIN EDE.belterex.V_REFLETS r" & Environment.NewLine & _
                               "                         ON (MaxControle.MaxDeDatCtle = r.DatCtle) AND (MaxControle.NumCheptel = r.NumCheptel)) AS DernierControle" & Environment.NewLine & _
                               "              ON tmp_Eleveurs.Cheptel = DernierControle.NumCheptel" & Environment.NewLine & _
                               "        )," & Environment.NewLine & _
                               "     tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT tmp_Controle.*," & Environment.NewLine & _
                               "                @MoisCl AS MoisCl," & Environment.NewLine & _
                               "                @DtFinMois AS DtFinMois," & Environment.NewLine & _
                               "                Commandes.IDCommande" & Environment.NewLine & _
                               "         FROM (SELECT c.IDCommande," & Environment.NewLine & _
                               "                      c.NumTiers" & Environment.NewLine & _
                               "               FROM dbo.FAC_CDE_COMMANDE c" & Environment.NewLine & _
                               "               WHERE ((c.CdAnnee=@CdAnnee)" & Environment.NewLine & _
                               "                  AND (c.CdPrestation=@CdPrestation)" & Environment.NewLine & _
                               "                  AND (c.MoisCL=@MoisCl))" & Environment.NewLine & _
                               "              ) AS Commandes" & Environment.NewLine & _
                               "         RIGHT JOIN tmp_Controle ON Commandes.NumTiers = tmp_Controle.Cheptel" & Environment.NewLine & _
                               "         WHERE Commandes.IDCommande Is Null" & Environment.NewLine & _
                               "        )" & Environment.NewLine & Environment.NewLine & _
                               "     /* Renvoi des données */" & Environment.NewLine & _
                               "     SELECT TOP (@MaxElev)" & Environment.NewLine & _
                               "            tmp_Restant.*" & Environment.NewLine & _
                               "     FROM tmp_Restant" & Environment.NewLine & _
                               "     WHERE (Cheptel LIKE @Departement)" & Environment.NewLine & _
                               "     ORDER BY Cheptel;" & Environment.NewLine & Environment.NewLine & _
                               "END")

            ' A ULTYCO row qualifies when its period overlaps the requested one: it started on or
            ' before @DtFinPeriode and has not ended or ended after @DtDebPeriode. A row ending
            ' exactly on @DtDebPeriode is left out.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_extract_cheptel_for_Controle_Laitier_Quarelia" & Environment.NewLine & _
                               "       @CdAnnee Char(2)," & Environment.NewLine & _
                               "       @CdPrestation int," & Environment.NewLine & _
                               "       @Departement varchar(3)," & Environment.NewLine & _
                               "       @MaxElev int," & Environment.NewLine & _
                               "       @Periode char(6)," & Environment.NewLine & _
                               "       @DtDebPeriode datetime," & Environment.NewLine & _
                               "       @DtFinPeriode datetime" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & Environment.NewLine & _
                               "     IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine & Environment.NewLine & _
                               "     WITH" & Environment.NewLine & _
                               "     tmp_Eleveurs /* Table temporaire des éleveurs actif en fin de mois à facturer */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT *" & Environment.NewLine & _
                               "         FROM EDE.belterex.ULTYCO" & Environment.NewLine & _
                               "         WHERE (((DACOCL<=@DtFinPeriode) AND (DAFICL Is Null))" & Environment.NewLine & _
                               "             OR ((DACOCL<=@DtFinPeriode) AND (DAFICL>@DtDebPeriode)))" & Environment.NewLine & _
                               "            AND (Cheptel like @Departement) AND (COSU=0)" & Environment.NewLine & _
                               "        )," & Environment.NewLine & _
                               "     tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT tmp_Eleveurs.*" & Environment.NewLine & _
                               "         FROM (SELECT c.IDCommande," & Environment.NewLine & _
                               "                      c.NumeroTiers" & Environment.NewLine & _
                               "               FROM dbo.FAC_CDE_COMMANDE c" & Environment.NewLine & _
                               "               WHERE ((c.CdAnnee=@CdAnnee)" & Environment.NewLine & _
                               "                  AND (c.CdPrestation=@CdPrestation)" & Environment.NewLine & _
                               "                  AND (c.MoisCL=@Periode))" & Environment.NewLine & _
                               "              ) AS Commandes" & Environment.NewLine & _
                               "         RIGHT JOIN tmp_Eleveurs ON Commandes.NumeroTiers = tmp_Eleveurs.Cheptel" & Environment.NewLine & _
                               "         WHERE Commandes.IDCommande Is Null" & Environment.NewLine & _
                               "        )" & Environment.NewLine & Environment.NewLine & _
                               "     /* Renvoi des données */" & Environment.NewLine & _
                               "     SELECT TOP (@MaxElev)" & Environment.NewLine & _
                               "            tmp_Restant.*" & Environment.NewLine & _
                               "     FROM tmp_Restant" & Environment.NewLine & _
                               "     ORDER BY Cheptel, DACOCL;" & Environment.NewLine & Environment.NewLine & _
                               "END")

            ' The two "--" remarks in this text end at the Environment.NewLine that follows them.
            ' Joining those lines would turn the rest of the query into comment text.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_extract_cheptel_for_cotisation_ECB" & Environment.NewLine & _
                               "      @CdAnnee Char(2)," & Environment.NewLine & _
                               "      @AdhCPL bit," & Environment.NewLine & _
                               "      @AdhCPV bit," & Environment.NewLine & _
                               "      @AdhHCP bit," & Environment.NewLine & _
                               "      @AdhCPLV bit," & Environment.NewLine & _
                               "      @CdPrestation int," & Environment.NewLine & _
                               "      @Departement varchar(3)," & Environment.NewLine & _
                               "      @MaxElev int" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & Environment.NewLine & _
                               "    IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine & Environment.NewLine & _
                               "    WITH" & Environment.NewLine & _
                               "    tmp_Eleveurs /* Table temporaire des éleveurs à facturer */" & Environment.NewLine & _
                               "    AS (" & Environment.NewLine & _
                               "        SELECT mv.Cheptel AS NumCheptel," & Environment.NewLine & _
                               "               mv.NbBovin," & Environment.NewLine & _
                               "               ec.TDDebCon AS DtDebECB," & Environment.NewLine & _
                               "               ec.TDFinCon AS DtFinECB," & Environment.NewLine & _
                               "               ul.TDaCrea AS DtDebCL," & Environment.NewLine & _
                               "               ul.TDaCes AS DtFinCL," & Environment.NewLine & _
                               "               ch.AdhFil," & Environment.NewLine & _
                               "               ch.AdhCCBV," & Environment.NewLine & _
                               "               ch.AdhCL," & Environment.NewLine & _
                               "               ch.Categorie" & Environment.NewLine & _
                               "       FROM EDE.belterex.V_MVT_ELEVEUR_BOVIN_ACTIF mv" & Environment.NewLine & _
                               "       INNER JOIN ((EDE.belterex.ECB ec LEFT JOIN belterex.CL_UL ul ON ec.Cheptel = ul.Cheptel)" & Environment.NewLine & _
                               "       INNER JOIN EDE.belterex.CHS ch ON ec.Cheptel = ch.Cheptel) ON mv.Cheptel = ch.Cheptel" & Environment.NewLine & _
                               "       WHERE (" & Environment.NewLine & _
                               "              ((@CdAnnee<='08') AND (" & Environment.NewLine & _
                               "                                     ((ec.TDFinCon Is Null) AND (ul.TDaCrea Is Null))" & Environment.NewLine & _
                               "                                     OR" & Environment.NewLine & _
                               "                                     ((ec.TDFinCon Is Null) AND (ul.TDaCes Is Not Null))" & Environment.NewLine & _
                               "                                    ) -- Tous les adhérents actifs Hors CL" & Environment.NewLine & _
                               "              )" & Environment.NewLine & _
                               "              OR" & Environment.NewLine & _
                               "              ((@CdAnnee>'08') AND (ec.TDFinCon Is Null)) -- Tous les adhérents actifs" & Environment.NewLine & _
                               "             )" & Environment.NewLine & _
                               "       )," & Environment.NewLine & _
                               "    tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine & _
                               "    AS (" & Environment.NewLine & _
                               "        SELECT e.*," & Environment.NewLine & _
                               "               com.IDCommande" & Environment.NewLine & _
                               "        FROM (SELECT c.IDCommande," & Environment.NewLine & _
                               "                     c.NumeroTiers" & Environment.NewLine & _
                               "              FROM dbo.FAC_CDE_COMMANDE c" & Environment.NewLine & _
                               "              WHERE ((c.CdPrestation=@CdPrestation)" & Environment.NewLine & _
                               "                     AND" & Environment.NewLine & _
                               "                     (((@CdAnnee='08') AND (GETDATE()>'01/01/2009') AND (c.DtValeur>'01/07/2008')) -- Facturation de l'année 2008 sur 2008 en janvier 2009" & Environment.NewLine & _
                               "                     OR" & Environment.NewLine & _
                               "                     ((@CdAnnee='08') AND (GETDATE()<'01/01/2009') AND (c.DtValeur<'01/07/2008')) -- Facturation de l'année 2007 sur 2008 en juin 2008" & Environment.NewLine & _
                               "                     OR" & Environment.NewLine & _
                               "                     ((@CdAnnee<>'08') AND (c.CdAnnee=@CdAnnee)))" & Environment.NewLine & _
                               "                    )" & Environment.NewLine & _
                               "             ) AS com" & Environment.NewLine & _
                               "        RIGHT JOIN tmp_Eleveurs e" & Environment.NewLine & _
                               "        ON com.NumeroTiers = e.NumCheptel" & Environment.NewLine & _
                               "        WHERE com.IDCommande Is Null" & Environment.NewLine & _
                               "       )," & Environment.NewLine & _
                               "    tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine & _
                               "    AS (" & Environment.NewLine & _
                               "        SELECT *" & Environment.NewLine & _
                               "        FROM tmp_Restant" & Environment.NewLine & _
                               "        WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine & _
                               "              OR" & Environment.NewLine & _
                               "              ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine & _
                               "              OR" & Environment.NewLine & _
                               "              (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine & _
                               "              OR" & Environment.NewLine & _
                               "              ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine & _
                               "       )" & Environment.NewLine & Environment.NewLine & _
                               "    /* Renvoi des données */" & Environment.NewLine & _
                               "    SELECT TOP (@MaxElev)" & Environment.NewLine & _
                               "           tmp_FiltreCategorie.*" & Environment.NewLine & _
                               "    FROM tmp_FiltreCategorie" & Environment.NewLine & _
                               "    WHERE (NumCheptel LIKE @Departement)" & Environment.NewLine & _
                               "    ORDER BY NumCheptel;" & Environment.NewLine & Environment.NewLine & _
                               "END")

            ' Books are EDI rows with NbBovValid > 0, TypDoc 'B' or 'O', and TDaFinPer equal to
            ' @DtFinLivre. The match is exact, time of day included.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_extract_cheptel_for_cotisation_LivreBovins" & Environment.NewLine & _
                               "       @CdTypeCotisation int," & Environment.NewLine & _
                               "       @DtFinLivre datetime," & Environment.NewLine & _
                               "       @AdhHCP bit," & Environment.NewLine & _
                               "       @AdhCPL bit," & Environment.NewLine & _
                               "       @AdhCPV bit," & Environment.NewLine & _
                               "       @AdhCPLV bit," & Environment.NewLine & _
                               "       @FiltreCheptel varchar(8)," & Environment.NewLine & _
                               "       @AllowDoublon bit" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & Environment.NewLine & _
                               "     WITH" & Environment.NewLine & _
                               "     tmp_LivreAnnee /* Recherche des livres des bovins réalisés */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT c.Cheptel," & Environment.NewLine & _
                               "                c.Categorie" & Environment.NewLine & _
                               "         FROM EDE.belterex.EDI e" & Environment.NewLine & _
                               "         INNER JOIN EDE.belterex.CHS c" & Environment.NewLine & _
                               "         ON c.Cheptel = e.Cheptel" & Environment.NewLine & _
                               "         WHERE ((e.NbBovValid > 0)" & Environment.NewLine & _
                               "            And ((e.TypDoc='B') or (e.TypDoc='O'))" & Environment.NewLine & _
                               "            And (e.TDaFinPer = @DtFinLivre))" & Environment.NewLine & _
                               "         GROUP BY c.Cheptel, c.Categorie" & Environment.NewLine & _
                               "        )," & Environment.NewLine & _
                               "     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT *" & Environment.NewLine & _
                               "         FROM tmp_LivreAnnee l" & Environment.NewLine & _
                               "         LEFT JOIN (SELECT IdComplCotisation, NumeroTiers" & Environment.NewLine & _
                               "                    FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine & _
                               "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" & Environment.NewLine & _
                               "         ON l.Cheptel=co.NumeroTiers" & Environment.NewLine & _
                               "         WHERE ((co.IdComplCotisation IS NULL) AND (@AllowDoublon=0)) OR (@AllowDoublon=1)" & Environment.NewLine & _
                               "        )," & Environment.NewLine & _
                               "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT *" & Environment.NewLine & _
                               "         FROM tmp_FiltreCotisation" & Environment.NewLine & _
                               "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine & _
                               "               OR" & Environment.NewLine & _
                               "               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine & _
                               "               OR" & Environment.NewLine & _
                               "               (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine & _
                               "               OR" & Environment.NewLine & _
                               "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine & _
                               "        )" & Environment.NewLine & Environment.NewLine & _
                               "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine & _
                               "     SELECT c.*" & Environment.NewLine & _
                               "     FROM tmp_FiltreCategorie f" & Environment.NewLine & _
                               "     INNER JOIN EDE.belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine & _
                               "     ON f.Cheptel=c.NumeroTiers" & Environment.NewLine & _
                               "     WHERE f.Cheptel LIKE @FiltreCheptel" & Environment.NewLine & _
                               "     ORDER BY c.NumeroTiers;" & Environment.NewLine & Environment.NewLine & _
                               "END")

            ' PRD rows of species 'O' or 'C' that started on or before @DtActifOC are kept when
            ' they are still running then. With @OnlyActifDtJour=1 only open-ended rows count, so
            ' a production that ends later than @DtActifOC is left out.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_extract_cheptel_for_cotisation_OC" & Environment.NewLine & _
                               "       @CdTypeCotisation int," & Environment.NewLine & _
                               "       @DtActifOC datetime," & Environment.NewLine & _
                               "       @OnlyActifDtJour bit," & Environment.NewLine & _
                               "       @FiltreCheptel varchar(8)," & Environment.NewLine & _
                               "       @AllowDoublon bit" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & Environment.NewLine & _
                               "     WITH" & Environment.NewLine & _
                               "     tmp_Actifs /* Recherche des éleveurs OC actifs à la date */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT Cheptel," & Environment.NewLine & _
                               "                Count(Espece) AS NombreEspeces" & Environment.NewLine & _
                               "         FROM EDE.belterex.PRD" & Environment.NewLine & _
                               "         WHERE ((Espece IN ('O','C'))" & Environment.NewLine & _
                               "            And (TDDebPr <= @DtActifOC)" & Environment.NewLine & _
                               "            And (" & Environment.NewLine & _
                               "                 ((@OnlyActifDtJour=0) And ((TDFinPr > @DtActifOC) or (TDFinPr IS NULL)))" & Environment.NewLine & _
                               "                 or" & Environment.NewLine & _
                               "                 ((@OnlyActifDtJour=1) And (TDFinPr IS NULL))" & Environment.NewLine & _
                               "                )" & Environment.NewLine & _
                               "               )" & Environment.NewLine & _
                               "         GROUP BY Cheptel" & Environment.NewLine & _
                               "        )," & Environment.NewLine & _
                               "     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT *" & Environment.NewLine & _
                               "         FROM tmp_Actifs l" & Environment.NewLine & _
                               "         LEFT JOIN (SELECT IdComplCotisation, NumeroTiers" & Environment.NewLine & _
                               "                    FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine & _
                               "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" & Environment.NewLine & _
                               "         ON l.Cheptel=co.NumeroTiers" & Environment.NewLine & _
                               "         WHERE ((co.IdComplCotisation IS NULL) AND (@AllowDoublon=0)) OR (@AllowDoublon=1)" & Environment.NewLine & _
                               "        )" & Environment.NewLine & Environment.NewLine & _
                               "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine & _
                               "     SELECT c.*" & Environment.NewLine & _
                               "     FROM tmp_FiltreCotisation f" & Environment.NewLine & _
                               "     INNER JOIN EDE.belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine & _
                               "     ON f.Cheptel=c.NumeroTiers" & Environment.NewLine & _
                               "     WHERE f.Cheptel LIKE @FiltreCheptel" & Environment.NewLine & _
                               "     ORDER BY c.NumeroTiers;" & Environment.NewLine & Environment.NewLine & _
                               "END")

            ' A farm qualifies with a positive QVAE value for criterion 'TBE003' in a Periode
            ' equal to @TrimestreSuiviAPCA. Grouping keeps one row per farm and category even when
            ' QVAE holds several.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_extract_cheptel_for_cotisation_SuiviAPCA" & Environment.NewLine & _
                               "       @CdTypeCotisation int," & Environment.NewLine & _
                               "       @TrimestreSuiviAPCA varchar(6)," & Environment.NewLine & _
                               "       @AdhHCP bit," & Environment.NewLine & _
                               "       @AdhCPL bit," & Environment.NewLine & _
                               "       @AdhCPV bit," & Environment.NewLine & _
                               "       @AdhCPLV bit," & Environment.NewLine & _
                               "       @FiltreCheptel varchar(8)," & Environment.NewLine & _
                               "       @AllowDoublon bit" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & Environment.NewLine & _
                               "     WITH" & Environment.NewLine & _
                               "     tmp_Moyenne /* Recherche de la moyenne suivi APCA */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT c.Cheptel," & Environment.NewLine & _
                               "                c.Categorie" & Environment.NewLine & _
                               "         FROM EDE.belterex.QVAE s" & Environment.NewLine & _
                               "         INNER JOIN EDE.belterex.CHS c" & Environment.NewLine & _
                               "         ON c.Cheptel = s.Cheptel" & Environment.NewLine & _
                               "         WHERE ((s.Valeur > 0)" & Environment.NewLine & _
                               "            AND (s.Critere = 'TBE003')" & Environment.NewLine & _
                               "            AND (s.Periode = @TrimestreSuiviAPCA))" & Environment.NewLine & _
                               "         GROUP BY c.Cheptel, c.Categorie" & Environment.NewLine & _
                               "        )," & Environment.NewLine & _
                               "     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT *" & Environment.NewLine & _
                               "         FROM tmp_Moyenne l" & Environment.NewLine & _
                               "         LEFT JOIN (SELECT IdComplCotisation, NumeroTiers" & Environment.NewLine & _
                               "                    FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine & _
                               "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" & Environment.NewLine & _
                               "         ON l.Cheptel=co.NumeroTiers" & Environment.NewLine & _
                               "         WHERE ((co.IdComplCotisation IS NULL) AND (@AllowDoublon=0)) OR (@AllowDoublon=1)" & Environment.NewLine & _
                               "        )," & Environment.NewLine & _
                               "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT *" & Environment.NewLine & _
                               "         FROM tmp_FiltreCotisation" & Environment.NewLine & _
                               "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine & _
                               "               OR" & Environment.NewLine & _
                               "               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine & _
                               "               OR" & Environment.NewLine & _
                               "               (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine & _
                               "               OR" & Environment.NewLine & _
                               "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine & _
                               "        )" & Environment.NewLine & Environment.NewLine & _
                               "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine & _
                               "     SELECT c.*" & Environment.NewLine & _
                               "     FROM tmp_FiltreCategorie f" & Environment.NewLine & _
                               "     INNER JOIN EDE.belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine & _
                               "     ON f.Cheptel=c.NumeroTiers" & Environment.NewLine & _
                               "     WHERE f.Cheptel LIKE @FiltreCheptel" & Environment.NewLine & _
                               "     ORDER BY c.NumeroTiers;" & Environment.NewLine & Environment.NewLine & _
                               "END")

            ' Each flag left NULL is switched off. With all five off, no row is returned.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_verif_cotisation_bovine_extraite_LivreBovin" & Environment.NewLine & _
                               "       @CdTypeCotisation int," & Environment.NewLine & _
                               "       @DtFinLivre datetime," & Environment.NewLine & _
                               "       @CotisOK bit," & Environment.NewLine & _
                               "       @CotisMaisCheptVide bit," & Environment.NewLine & _
                               "       @CotisCalcDifNb bit," & Environment.NewLine & _
                               "       @CotisNoRemiseElec bit," & Environment.NewLine & _
                               "       @CotisNoSaisieElec bit" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & Environment.NewLine & _
                               "     /* Mise à 0 des valeurs nulles */" & Environment.NewLine & _
                               "     IF (@CotisOK is NULL) SELECT @CotisOK=0;" & Environment.NewLine & _
                               "     IF (@CotisMaisCheptVide is NULL) SELECT @CotisMaisCheptVide=0;" & Environment.NewLine & _
                               "     IF (@CotisCalcDifNb is NULL) SELECT @CotisCalcDifNb=0;" & Environment.NewLine & _
                               "     IF (@CotisNoRemiseElec is NULL) SELECT @CotisNoRemiseElec=0;" & Environment.NewLine & _
                               "     IF (@CotisNoSaisieElec is NULL) SELECT @CotisNoSaisieElec=0;" & Environment.NewLine & Environment.NewLine & _
                               "     DECLARE @TauxMinRemiseElec decimal(5,2);" & Environment.NewLine & _
                               "     SET @TauxMinRemiseElec = (SELECT TauxMinRemiseNotifElectronique" & Environment.NewLine & _
                               "                               FROM INTER_SERVICES.dbo.FAC_TYPE_COTISATION" & Environment.NewLine & _
                               "                               WHERE IdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine & _
                               "     SET @TauxMinRemiseElec = (ISNULL(@TauxMinRemiseElec,0)/100);" & Environment.NewLine & Environment.NewLine & _
                               "     WITH" & Environment.NewLine & _
                               "     tmpCotExtraite /* Recherche des cotisations extraites et non mises en facturation */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT *" & Environment.NewLine & _
                               "         FROM dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine & _
                               "         WHERE ((CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine & _
                               "                AND" & Environment.NewLine & _
                               "                (DtMiseEnFact is Null)" & Environment.NewLine & _
                               "               )" & Environment.NewLine & _
                               "        )," & Environment.NewLine & _
                               "     tmpAvecEffectifLB /* Rajout de l'effectif calculé à @DtFinLivre */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT tmpCotExtraite.*," & Environment.NewLine & _
                               "                effLB.NbBovinsCalcule" & Environment.NewLine & _
                               "         FROM (" & Environment.NewLine & _
                               "               SELECT Cheptel," & Environment.NewLine & _
                               "                      Count(Bovin) AS NbBovinsCalcule" & Environment.NewLine & _
                               "               FROM EDE.belterex.MVT" & Environment.NewLine & _
                               "               WHERE ((TDentree<=@DtFinLivre)" & Environment.NewLine & _
                               "                      AND" & Environment.NewLine & _
                               "                      ((TDsortie Is Null) OR (TDsortie>@DtFinLivre))" & Environment.NewLine & _
                               "                     )" & Environment.NewLine & _
                               "               GROUP BY Cheptel" & Environment.NewLine & _
                               "              ) AS effLB" & Environment.NewLine & _
                               "         RIGHT JOIN tmpCotExtraite" & Environment.NewLine & _
                               "         ON (TmpCotExtraite.NumeroTiers = effLB.Cheptel)" & Environment.NewLine & _
                               "        )," & Environment.NewLine & _
                               "     tmpAvecEffectifDtJour /* Rajout de l'effectif à la date du jour */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT tmpAvecEffectifLB.*," & Environment.NewLine & _
                               "                eff.NbBovinsDtJour" & Environment.NewLine & _
                               "         FROM (" & Environment.NewLine & _
                               "               SELECT Cheptel," & Environment.NewLine & _
                               "                      Count(Bovin) AS NbBovinsDtJour" & Environment.NewLine & _
                               "               FROM EDE.belterex.MVT" & Environment.NewLine & _
                               "               WHERE TDsortie Is Null" & Environment.NewLine & _
                               "               GROUP BY Cheptel" & Environment.NewLine & _
                               "              ) AS eff" & Environment.NewLine & _
                               "         RIGHT JOIN tmpAvecEffectifLB" & Environment.NewLine & _
                               "         ON (tmpAvecEffectifLB.NumeroTiers = eff.Cheptel)" & Environment.NewLine & _
                               "        )" & Environment.NewLine & Environment.NewLine & _
                               "     /* Renvoi des résultats selon les critères */" & Environment.NewLine & _
                               "     SELECT c.*," & Environment.NewLine & _
                               "            res.NbBovinsCalcule," & Environment.NewLine & _
                               "            res.NbBovinsDtJour," & Environment.NewLine & _
                               "            res.TauxNotifElectronique" & Environment.NewLine & _
                               "     FROM tmpAvecEffectifDtJour res" & Environment.NewLine & _
                               "     INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine & _
                               "     ON (res.CdComplCotisation=c.IdComplCotisation)" & Environment.NewLine & _
                               "     WHERE (((@CotisOK=1) AND (res.NbBovins=NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine & _
                               "            OR" & Environment.NewLine & _
                               "            ((@CotisMaisCheptVide=1) AND (res.NbBovinsDtJour is NULL))" & Environment.NewLine & _
                               "            OR" & Environment.NewLine & _
                               "            ((@CotisCalcDifNb=1) AND (res.NbBovins<>res.NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine & _
                               "            OR" & Environment.NewLine & _
                               "            ((@CotisNoRemiseElec=1) AND (res.TauxNotifElectronique>0) AND (res.TauxNotifElectronique < @TauxMinRemiseElec))" & Environment.NewLine & _
                               "            OR" & Environment.NewLine & _
                               "            ((@CotisNoSaisieElec=1) AND ((res.NbMvtElectronique=0) OR (res.NbMvtElectronique IS NULL)) AND (res.AvecAboNotifElec=1))" & Environment.NewLine & _
                               "           )" & Environment.NewLine & _
                               "     ORDER BY NumeroTiers ASC;" & Environment.NewLine & Environment.NewLine & _
                               "END")

            ' This has the same checks as sp_verif_cotisation_bovine_extraite_LivreBovin, but the
            ' compared figure is the QVAE Valeur for criterion 'TBE003' at @PeriodeSuivi. That
            ' value is taken as stored, not counted from animals.
            Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_verif_cotisation_bovine_extraite_SuiviAPCA" & Environment.NewLine & _
                               "       @CdTypeCotisation int," & Environment.NewLine & _
                               "       @PeriodeSuivi varchar(6)," & Environment.NewLine & _
                               "       @CotisOK bit," & Environment.NewLine & _
                               "       @CotisMaisCheptVide bit," & Environment.NewLine & _
                               "       @CotisCalcDifNb bit," & Environment.NewLine & _
                               "       @CotisNoRemiseElec bit," & Environment.NewLine & _
                               "       @CotisNoSaisieElec bit" & Environment.NewLine & _
                               "AS" & Environment.NewLine & _
                               "BEGIN" & Environment.NewLine & Environment.NewLine & _
                               "     /* Mise à 0 des valeurs nulles */" & Environment.NewLine & _
                               "     IF (@CotisOK is NULL) SELECT @CotisOK=0;" & Environment.NewLine & _
                               "     IF (@CotisMaisCheptVide is NULL) SELECT @CotisMaisCheptVide=0;" & Environment.NewLine & _
                               "     IF (@CotisCalcDifNb is NULL) SELECT @CotisCalcDifNb=0;" & Environment.NewLine & _
                               "     IF (@CotisNoRemiseElec is NULL) SELECT @CotisNoRemiseElec=0;" & Environment.NewLine & _
                               "     IF (@CotisNoSaisieElec is NULL) SELECT @CotisNoSaisieElec=0;" & Environment.NewLine & Environment.NewLine & _
                               "     DECLARE @TauxMinRemiseElec decimal(5,2);" & Environment.NewLine & _
                               "     SET @TauxMinRemiseElec = (SELECT TauxMinRemiseNotifElectronique" & Environment.NewLine & _
                               "                               FROM INTER_SERVICES.dbo.FAC_TYPE_COTISATION" & Environment.NewLine & _
                               "                               WHERE IdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine & _
                               "     SET @TauxMinRemiseElec = (ISNULL(@TauxMinRemiseElec,0)/100);" & Environment.NewLine & Environment.NewLine & _
                               "     WITH" & Environment.NewLine & _
                               "     tmpCotExtraite /* Recherche des cotisations extraites et non mises en facturation */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT *" & Environment.NewLine & _
                               "         FROM dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine & _
                               "         WHERE ((CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine & _
                               "                AND" & Environment.NewLine & _
                               "                (DtMiseEnFact is Null)" & Environment.NewLine & _
                               "               )" & Environment.NewLine & _
                               "        )," & Environment.NewLine & _
                               "     tmpAvecEffectifSQ /* Rajout de l'effectif SuiviQualité à @PeriodeSuivi */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT tmpCotExtraite.*," & Environment.NewLine & _
                               "                effSQ.NbBovinsCalcule" & Environment.NewLine & _
                               "         FROM (" & Environment.NewLine & _
                               "               SELECT Cheptel," & Environment.NewLine & _
                               "                      Valeur AS NbBovinsCalcule" & Environment.NewLine & _
                               "               FROM EDE.belterex.QVAE" & Environment.NewLine & _
                               "               WHERE ((Periode=@PeriodeSuivi)" & Environment.NewLine & _
                               "                       AND" & Environment.NewLine & _
                               "                      (Critere='TBE003')" & Environment.NewLine & _
                               "                     )" & Environment.NewLine & _
                               "              ) AS effSQ" & Environment.NewLine & _
                               "         RIGHT JOIN tmpCotExtraite" & Environment.NewLine & _
                               "         ON (tmpCotExtraite.NumeroTiers = effSQ.Cheptel)" & Environment.NewLine & _
                               "        )," & Environment.NewLine & _
                               "     tmpAvecEffectifDtJour /* Rajout de l'effectif à la date du jour */" & Environment.NewLine & _
                               "     AS (" & Environment.NewLine & _
                               "         SELECT tmpAvecEffectifSQ.*," & Environment.NewLine & _
                               "                eff.NbBovinsDtJour" & Environment.NewLine & _
                               "         FROM (" & Environment.NewLine & _
                               "               SELECT Cheptel," & Environment.NewLine & _
                               "                      Count(Bovin) AS NbBovinsDtJour" & Environment.NewLine & _
                               "               FROM EDE.belterex.MVT" & Environment.NewLine & _
                               "               WHERE TDsortie Is Null" & Environment.NewLine & _
                               "               GROUP BY Cheptel" & Environment.NewLine & _
                               "              ) AS eff" & Environment.NewLine & _
                               "         RIGHT JOIN tmpAvecEffectifSQ" & Environment.NewLine & _
                               "         ON (tmpAvecEffectifSQ.NumeroTiers = eff.Cheptel)" & Environment.NewLine & _
                               "        )" & Environment.NewLine & Environment.NewLine & _
                               "     /* Renvoi des résultats selon les critères */" & Environment.NewLine & _
                               "     SELECT c.*," & Environment.NewLine & _
                               "            res.NbBovinsCalcule," & Environment.NewLine & _
                               "            res.NbBovinsDtJour," & Environment.NewLine & _
                               "            res.TauxNotifElectronique" & Environment.NewLine & _
                               "     FROM tmpAvecEffectifDtJour res" & Environment.NewLine & _
                               "     INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine & _
                               "     ON (res.CdComplCotisation=c.IdComplCotisation)" & Environment.NewLine & _
                               "     WHERE (((@CotisOK=1) AND (res.NbBovins=NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine & _
                               "            OR" & Environment.NewLine & _
                               "            ((@CotisMaisCheptVide=1) AND (res.NbBovinsDtJour is NULL))" & Environment.NewLine & _
                               "            OR" & Environment.NewLine & _
                               "            ((@CotisCalcDifNb=1) AND (res.NbBovins<>res.NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine & _
                               "            OR" & Environment.NewLine & _
                               "            ((@CotisNoRemiseElec=1) AND (res.TauxNotifElectronique>0) AND (res.TauxNotifElectronique < @TauxMinRemiseElec))" & Environment.NewLine & _
                               "            OR" & Environment.NewLine & _
                               "            ((@CotisNoSaisieElec=1) AND ((res.NbMvtElectronique=0) OR (res.NbMvtElectronique IS NULL)) AND (res.AvecAboNotifElec=1))" & Environment.NewLine & _
                               "           )" & Environment.NewLine & _
                               "     ORDER BY NumeroTiers ASC;" & Environment.NewLine & Environment.NewLine & _
                               "END")

        End Sub

    End Class
End Namespace
