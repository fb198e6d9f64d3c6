' Moves the database schema from version 13 to 14 by giving new bodies to two stored procedures in
' the ede schema. The ALTER statements fail unless both procedures already exist. The constructor
' fixes the version pair and the worker and checker objects passed to the base updater.
' FillSqlCommands is the only place that adds work. The first procedure lists herds that still
' lack a contribution of a given type for a given book end date. The second lists contributions
' that were extracted but not yet invoiced, and compares their declared head count with counts
' rebuilt from animal movements.
Namespace Lordaren.Elevage.Data.Updates
    ''' <summary>
    ''' Ajoute des critères de top départ client dans les cotisations à facturer
    ''' </summary>
    Friend NotInheritable Class Version0013To0014Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Instanciation d'un objet de mise à jour depuis la version 13 vers la version 14 de la base de données
        ''' </summary>
        Public Sub New()
            ' Passes the base updater a worker from EdeDataWorker.NewInstance, a new
            ' EdeDataChecker, and the version pair 13 and 14.
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 13, 14)
        End Sub

        ''' <summary>
        ''' Queues the two ALTER PROCEDURE texts in order, each as one string. This fits the T-SQL
        ''' rule that CREATE or ALTER PROCEDURE must stand alone in its batch. Each text is built
        ''' with Environment.NewLine between lines, so the procedure source keeps readable line
        ''' breaks.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' A herd qualifies when an EDI document of type B or O with at least one valid bovine
            ' has TDaFinPer equal to @DtFinLivre. Grouping by herd and category gives one row per
            ' pair, so a herd filed under two enabled categories comes back twice. The LEFT JOIN
            ' with an IS NULL test drops herds that already have a FAC_COMPL_COTISATION row of
            ' @CdTypeCotisation. Only CPL, CPV, HCP and CPLV can pass, each only when its flag
            ' equals 1; a NULL flag never matches. @Departement is a LIKE pattern on the herd
            ' number, so '67%' keeps herds beginning with 67.
            EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation" & System.Environment.NewLine &
                            "       @CdTypeCotisation int," & System.Environment.NewLine &
                            "       @DtFinLivre datetime," & System.Environment.NewLine &
                            "       @AdhHCP bit," & System.Environment.NewLine &
                            "       @AdhCPL bit," & System.Environment.NewLine &
                            "       @AdhCPV bit," & System.Environment.NewLine &
                            "       @AdhCPLV bit," & System.Environment.NewLine &
                            "       @Departement varchar(3)" & System.Environment.NewLine &
                            "AS" & System.Environment.NewLine &
                            "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                            "     WITH" & System.Environment.NewLine &
                            "     tmp_LivreAnnee /* Recherche des livres des bovins réalisés */" & System.Environment.NewLine &
                            "     AS (" & System.Environment.NewLine &
                            "         SELECT c.Cheptel," & System.Environment.NewLine &
                            "                c.Categorie" & System.Environment.NewLine &
                            "         FROM belterex.EDI e" & System.Environment.NewLine &
                            "         INNER JOIN belterex.CHS c" & System.Environment.NewLine &
                            "         ON c.Cheptel = e.Cheptel" & System.Environment.NewLine &
                            "         WHERE ((e.NbBovValid > 0)" & System.Environment.NewLine &
                            "            And ((e.TypDoc='B') or (e.TypDoc='O'))" & System.Environment.NewLine &
                            "            And (e.TDaFinPer = @DtFinLivre))" & System.Environment.NewLine &
                            "         GROUP BY c.Cheptel, c.Categorie" & System.Environment.NewLine &
                            "        )," & System.Environment.NewLine &
                            "     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" & System.Environment.NewLine &
                            "     AS (" & System.Environment.NewLine &
                            "         SELECT *" & System.Environment.NewLine &
                            "         FROM tmp_LivreAnnee l" & System.Environment.NewLine &
                            "         LEFT JOIN (SELECT IdComplCotisation, NumTiers" & System.Environment.NewLine &
                            "                    FROM INTER_SERVICES.dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
                            "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" & System.Environment.NewLine &
                            "         ON l.Cheptel=co.NumTiers" & System.Environment.NewLine &
                            "         WHERE co.IdComplCotisation IS NULL" & System.Environment.NewLine &
                            "        )," & System.Environment.NewLine &
                            "     tmp_FiltreCategorie /* Filtrage des catégories */" & System.Environment.NewLine &
                            "     AS (" & System.Environment.NewLine &
                            "         SELECT *" & System.Environment.NewLine &
                            "         FROM tmp_FiltreCotisation" & System.Environment.NewLine &
                            "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & System.Environment.NewLine &
                            "               OR" & System.Environment.NewLine &
                            "               ((Categorie='CPV') AND (@AdhCPV=1))" & System.Environment.NewLine &
                            "               OR" & System.Environment.NewLine &
                            "               ((Categorie='HCP') AND (@AdhHCP=1))" & System.Environment.NewLine &
                            "               OR" & System.Environment.NewLine &
                            "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & System.Environment.NewLine &
                            "        )" & System.Environment.NewLine & System.Environment.NewLine &
                            "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & System.Environment.NewLine &
                            "     SELECT c.*" & System.Environment.NewLine &
                            "     FROM tmp_FiltreCategorie f" & System.Environment.NewLine &
                            "     INNER JOIN belterex.V_CheptelAsTiers_DernierDet c" & System.Environment.NewLine &
                            "     ON f.Cheptel=c.NumTiers" & System.Environment.NewLine &
                            "     WHERE f.Cheptel LIKE @Departement" & System.Environment.NewLine &
                            "     ORDER BY c.NumTiers;" & System.Environment.NewLine & System.Environment.NewLine &
                            "END")
            ' NULL flags are first turned into 0, and the semicolons after those IF lines are
            ' required because a WITH clause must follow a terminated statement. NbBovinsCalcule
            ' counts MVT animals that entered on or before @DtFinLivre and had not left by then.
            ' NbBovinsDtJour counts animals with no exit date. The RIGHT JOINs keep every unbilled
            ' extracted row and leave a count NULL when the herd has no matching movement.
            ' Example: NbBovins 40, computed 38, 35 today is returned only through
            ' @CotisCalcDifNb. A NULL computed count with animals today meets none of the three
            ' branches.
            EnqueueWithInfo("ALTER PROCEDURE ede.sp_verif_cotisation_bovine_extraite" & System.Environment.NewLine &
                            "       @CDTypeCotisation int," & System.Environment.NewLine &
                            "       @DtFinLivre datetime," & System.Environment.NewLine &
                            "       @CotisOK bit," & System.Environment.NewLine &
                            "       @CotisMaisCheptVide bit," & System.Environment.NewLine &
                            "       @CotisCalcDifNb bit" & System.Environment.NewLine &
                            "AS" & System.Environment.NewLine &
                            "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                            "     /* Mise à 0 des valeurs nulles */" & System.Environment.NewLine &
                            "     IF (@CotisOK is NULL) SELECT @CotisOK=0;" & System.Environment.NewLine &
                            "     IF (@CotisMaisCheptVide is NULL) SELECT @CotisMaisCheptVide=0;" & System.Environment.NewLine &
                            "     IF (@CotisCalcDifNb is NULL) SELECT @CotisCalcDifNb=0;" & System.Environment.NewLine & System.Environment.NewLine &
                            "     WITH" & System.Environment.NewLine &
                            "     tmpCotExtraite /* Recherche des cotisations extraites et non mises en facturation */" & System.Environment.NewLine &
                            "     AS (" & System.Environment.NewLine &
                            "         SELECT *" & System.Environment.NewLine &
                            "         FROM INTER_SERVICES.dbo.V_FAC_FACTURE_COTISATION" & System.Environment.NewLine &
                            "         WHERE ((CdTypeCotisation=@CdTypeCotisation)" & System.Environment.NewLine &
                            "                AND" & System.Environment.NewLine &
                            "                (DtMiseEnFact is Null)" & System.Environment.NewLine &
                            "               )" & System.Environment.NewLine &
                            "        )," & System.Environment.NewLine &
                            "     tmpAvecEffectif /* Rajout de l'effectif calculé à @DtFinLivre */" & System.Environment.NewLine &
                            "     AS (" & System.Environment.NewLine &
                            "         SELECT tmpCotExtraite.*," & System.Environment.NewLine &
                            "                eff.NbBovinsCalcule" & System.Environment.NewLine &
                            "         FROM (" & System.Environment.NewLine &
                            "               SELECT Cheptel," & System.Environment.NewLine &
                            "                      Count(Bovin) AS NbBovinsCalcule" & System.Environment.NewLine &
                            "               FROM belterex.MVT" & System.Environment.NewLine &
                            "               WHERE ((TDentree<=@DtFinLivre)" & System.Environment.NewLine &
                            "                      AND" & System.Environment.NewLine &
                            "                      ((TDsortie Is Null) OR (TDsortie>@DtFinLivre))" & System.Environment.NewLine &
                            "                     )" & System.Environment.NewLine &
                            "               GROUP BY Cheptel" & System.Environment.NewLine &
                            "              ) AS eff" & System.Environment.NewLine &
                            "         RIGHT JOIN tmpCotExtraite" & System.Environment.NewLine &
                            "         ON (TmpCotExtraite.NumTiers = eff.Cheptel)" & System.Environment.NewLine &
                            "        )," & System.Environment.NewLine &
                            "     tmpAvecEffectifDtJour /* Rajout de l'effectif à la date du jour */" & System.Environment.NewLine &
                            "     AS (" & System.Environment.NewLine &
                            "         SELECT tmpAvecEffectif.*," & System.Environment.NewLine &
                            "                eff.NbBovinsDtJour" & System.Environment.NewLine &
                            "         FROM (" & System.Environment.NewLine &
                            "               SELECT Cheptel," & System.Environment.NewLine &
                            "                      Count(Bovin) AS NbBovinsDtJour" & System.Environment.NewLine &
                            "               FROM belterex.MVT" & System.Environment.NewLine &
                            "               WHERE TDsortie Is Null" & System.Environment.NewLine &
                            "               GROUP BY Cheptel" & System.Environment.NewLine &
                            "              ) AS eff" & System.Environment.NewLine &
                            "         RIGHT JOIN tmpAvecEffectif" & System.Environment.NewLine &
                            "         ON (tmpAvecEffectif.NumTiers = eff.Cheptel)" & System.Environment.NewLine &
                            "        )" & System.Environment.NewLine & System.Environment.NewLine &
                            "     /* Renvoi des résultats selon les critères */" & System.Environment.NewLine &
                            "     SELECT c.*," & System.Environment.NewLine &
                            "            res.NbBovinsCalcule," & System.Environment.NewLine &
                            "            res.NbBovinsDtJour" & System.Environment.NewLine &
                            "     FROM tmpAvecEffectifDtJour res" & System.Environment.NewLine &
                            "     INNER JOIN INTER_SERVICES.dbo.FAC_COMPL_COTISATION c" & System.Environment.NewLine &
                            "     ON (res.CdComplCotisation=c.IdComplCotisation)" & System.Environment.NewLine &
                            "     WHERE (((@CotisOK=1) AND (res.NbBovins=NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & System.Environment.NewLine &
                            "            OR" & System.Environment.NewLine &
                            "            ((@CotisMaisCheptVide=1) AND (res.NbBovinsDtJour is NULL))" & System.Environment.NewLine &
                            "            OR" & System.Environment.NewLine &
                            "            ((@CotisCalcDifNb=1) AND (res.NbBovins<>res.NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & System.Environment.NewLine &
                            "           );" & System.Environment.NewLine & System.Environment.NewLine &
                            "END")
        End Sub

    End Class
End Namespace
