' Queues the SQL statements that replace the single fee-extraction procedure
' ede.sp_extract_cheptel_for_cotisation with two procedures, and redefines the subscription
' extraction procedure ede.sp_extract_cheptel_for_abonnement_EstElevage. One new procedure picks
' herds from bovine register documents and the other from follow-up values. The constructor gives
' the base class a data worker, a checker and the numbers 22 and 23. FillSqlCommands only enqueues
' statements, in the order drop, create, create, alter. Both new procedures return rows of
' belterex.V_CheptelAsTiers_DernierDet, so their result columns are the same.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
Friend NotInheritable Class Version0022To0023Updater
	Inherits BaseSqlServerUpdater

	Public Sub New()
		' A new EdeDataWorker instance and a new EdeDataChecker are built for each updater.
		' Version0023To0024Updater passes 23 as its first number, so the number pairs of the two
		' updaters chain one onto the other.
		MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 22, 23)
	End Sub

	Protected Overrides Sub FillSqlCommands()

		' The old combined procedure is dropped before its replacements are queued. Once this step
		' runs, anything that still calls ede.sp_extract_cheptel_for_cotisation must call the
		' LivreBovins or SuiviAPCA variant instead.
		EnqueueDropProcedure("ede.sp_extract_cheptel_for_cotisation", True)

		' A herd qualifies when it has an EDI document of type 'B' or 'O' with NbBovValid above
		' zero and TDaFinPer exactly equal to @DtFinLivre, so a stored time part that differs from
		' the parameter's excludes the row. The GROUP BY collapses several such documents into one
		' row per herd and category. The LEFT JOIN with IS NULL keeps only herds without a
		' FAC_COMPL_COTISATION row of this type. Only categories CPL, CPV, HCP and CPLV can pass,
		' each only when its flag is 1, so all flags at 0 return nothing.
		EnqueueWithInfo("CREATE PROCEDURE ede.sp_extract_cheptel_for_cotisation_LivreBovins" & Environment.NewLine &
						"       @CdTypeCotisation int," & Environment.NewLine &
						"       @DtFinLivre datetime," & Environment.NewLine &
						"       @AdhHCP bit," & Environment.NewLine &
						"       @AdhCPL bit," & Environment.NewLine &
						"       @AdhCPV bit," & Environment.NewLine &
						"       @AdhCPLV bit," & Environment.NewLine &
						"       @Departement varchar(3)" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine & Environment.NewLine &
						"     WITH" & Environment.NewLine &
						"     tmp_LivreAnnee /* Recherche des livres des bovins réalisés */" & Environment.NewLine &
						"     AS (" & Environment.NewLine &
						"         SELECT c.Cheptel," & Environment.NewLine &
						"                c.Categorie" & Environment.NewLine &
						"         FROM belterex.EDI e" & Environment.NewLine &
						"         INNER JOIN belterex.CHS c" & Environment.NewLine &
						"         ON c.Cheptel = e.Cheptel" & Environment.NewLine &
						"         WHERE ((e.NbBovValid > 0)" & Environment.NewLine &
						"            And ((e.TypDoc='B') or (e.TypDoc='O'))" & Environment.NewLine &
						"            And (e.TDaFinPer = @DtFinLivre))" & Environment.NewLine &
						"         GROUP BY c.Cheptel, c.Categorie" & Environment.NewLine &
						"        )," & Environment.NewLine &
						"     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" & Environment.NewLine &
						"     AS (" & Environment.NewLine &
						"         SELECT *" & Environment.NewLine &
						"         FROM tmp_LivreAnnee l" & Environment.NewLine &
						"         LEFT JOIN (SELECT IdComplCotisation, NumTiers" & Environment.NewLine &
						"                    FROM INTER_SERVICES.dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
						"                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" & Environment.NewLine &
						"         ON l.Cheptel=co.NumTiers" & Environment.NewLine &
						"         WHERE co.IdComplCotisation IS NULL" & Environment.NewLine &
						"        )," & Environment.NewLine &
						"     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
						"     AS (" & Environment.NewLine &
						"         SELECT *" & Environment.NewLine &
						"         FROM tmp_FiltreCotisation" & Environment.NewLine &
						"         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
						"               OR" & Environment.NewLine &
						"               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
						"               OR" & Environment.NewLine &
						"               ((Categorie='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
						"               OR" & Environment.NewLine &
						"               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
						"        )" & Environment.NewLine & Environment.NewLine &
						"     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine &
						"     SELECT c.*" & Environment.NewLine &
						"     FROM tmp_FiltreCategorie f" & Environment.NewLine &
						"     INNER JOIN belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine &
						"     ON f.Cheptel=c.NumTiers" & Environment.NewLine &
						"     WHERE f.Cheptel LIKE @Departement" & Environment.NewLine &
						"     ORDER BY c.NumTiers;" & Environment.NewLine & Environment.NewLine &
						"END")

		' Same shape as the LivreBovins procedure, but a herd qualifies through an belterex.QVAE row
		' with criterion 'TBE003', Valeur above zero and Periode equal to @TrimestreSuiviAPCA,
		' which holds at most six characters. The exclusion of fees already generated, the
		' category flags, the @Departement pattern and the ordering work as in LivreBovins, so a
		' change to a shared part belongs in both bodies.
		EnqueueWithInfo("CREATE PROCEDURE ede.sp_extract_cheptel_for_cotisation_SuiviAPCA" & Environment.NewLine &
						"       @CdTypeCotisation int," & Environment.NewLine &
						"       @TrimestreSuiviAPCA varchar(6)," & Environment.NewLine &
						"       @AdhHCP bit," & Environment.NewLine &
						"       @AdhCPL bit," & Environment.NewLine &
						"       @AdhCPV bit," & Environment.NewLine &
						"       @AdhCPLV bit," & Environment.NewLine &
						"       @Departement varchar(3)" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine & Environment.NewLine &
						"     WITH" & Environment.NewLine &
						"     tmp_Moyenne /* Recherche de la moyenne suivi APCA */" & Environment.NewLine &
						"     AS (" & Environment.NewLine &
						"         SELECT c.Cheptel," & Environment.NewLine &
						"                c.Categorie" & Environment.NewLine &
						"         FROM belterex.QVAE s" & Environment.NewLine &
						"         INNER JOIN belterex.CHS c" & Environment.NewLine &
						"         ON c.Cheptel = s.Cheptel" & Environment.NewLine &
						"         WHERE ((s.Valeur > 0)" & Environment.NewLine &
						"            AND (s.Critere = 'TBE003')" & Environment.NewLine &
						"            AND (s.Periode = @TrimestreSuiviAPCA))" & Environment.NewLine &
						"         GROUP BY c.Cheptel, c.Categorie" & Environment.NewLine &
						"        )," & Environment.NewLine &
						"     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" & Environment.NewLine &
						"     AS (" & Environment.NewLine &
						"         SELECT *" & Environment.NewLine &
						"         FROM tmp_Moyenne l" & Environment.NewLine &
						"         LEFT JOIN (SELECT IdComplCotisation, NumTiers" & Environment.NewLine &
						"                    FROM INTER_SERVICES.dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
						"                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" & Environment.NewLine &
						"         ON l.Cheptel=co.NumTiers" & Environment.NewLine &
						"         WHERE co.IdComplCotisation IS NULL" & Environment.NewLine &
						"        )," & Environment.NewLine &
						"     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
						"     AS (" & Environment.NewLine &
						"         SELECT *" & Environment.NewLine &
						"         FROM tmp_FiltreCotisation" & Environment.NewLine &
						"         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
						"               OR" & Environment.NewLine &
						"               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
						"               OR" & Environment.NewLine &
						"               ((Categorie='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
						"               OR" & Environment.NewLine &
						"               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
						"        )" & Environment.NewLine & Environment.NewLine &
						"     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine &
						"     SELECT c.*" & Environment.NewLine &
						"     FROM tmp_FiltreCategorie f" & Environment.NewLine &
						"     INNER JOIN belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine &
						"     ON f.Cheptel=c.NumTiers" & Environment.NewLine &
						"     WHERE f.Cheptel LIKE @Departement" & Environment.NewLine &
						"     ORDER BY c.NumTiers;" & Environment.NewLine & Environment.NewLine &
						"END")

		' @MaxElev at 0 or NULL becomes 100000 before TOP is applied, so with 0 up to 100000 rows
		' return, while 50 returns the first 50 herds by Cheptel. A herd is kept while its web
		' bovine subscription covers @DtActif: it started on or before that date and has no end
		' date or ends after it. The RIGHT JOIN with IS NULL drops herds that already have an
		' order for @CdAnnee and @CdPrestation. @Departement is matched with LIKE and holds at
		' most three characters, so a pattern such as '35%' selects a prefix, while a value
		' without a wildcard matches only an equal Cheptel.
		EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_abonnement_EstElevage" & Environment.NewLine &
						"      @CdAnnee Char(2)," & Environment.NewLine &
						"      @CdPrestation int," & Environment.NewLine &
						"      @Departement varchar(3)," & Environment.NewLine &
						"      @MaxElev int," & Environment.NewLine &
						"      @DtActif datetime" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine & Environment.NewLine &
						"    IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine & Environment.NewLine &
						"    WITH" & Environment.NewLine &
						"    tmp_Eleveurs /* Table temporaire des éleveurs à facturer */" & Environment.NewLine &
						"    AS (" & Environment.NewLine &
						"        SELECT a.*," & Environment.NewLine &
						"               m.NbBovin" & Environment.NewLine &
						"        FROM belterex.V_ABO a" & Environment.NewLine &
						"        LEFT JOIN belterex.V_MVT_ELEVEUR_BOVIN_ACTIF m" & Environment.NewLine &
						"        ON a.Cheptel = m.Cheptel" & Environment.NewLine &
						"        WHERE ((a.DtDebWebBovin<=@DtActif) AND ((a.DtFinWebBovin IS NULL) OR (a.DtFinWebBovin>@DtActif)))" & Environment.NewLine &
						"       )," & Environment.NewLine &
						"    tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine &
						"    AS (" & Environment.NewLine &
						"        SELECT tmp_Eleveurs.*," & Environment.NewLine &
						"               Commandes.IDCommande" & Environment.NewLine &
						"        FROM (SELECT c.IDCommande," & Environment.NewLine &
						"                     c.NumTiers" & Environment.NewLine &
						"              FROM INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
						"              WHERE ((c.CdAnnee=@CdAnnee)" & Environment.NewLine &
						"                 AND (c.CdPrestation=@CdPrestation))" & Environment.NewLine &
						"             ) AS Commandes" & Environment.NewLine &
						"        RIGHT JOIN tmp_Eleveurs ON Commandes.NumTiers = tmp_Eleveurs.Cheptel" & Environment.NewLine &
						"        WHERE Commandes.IDCommande Is Null" & Environment.NewLine &
						"       )" & Environment.NewLine & Environment.NewLine &
						"    /* Renvoi des données */" & Environment.NewLine &
						"    SELECT TOP (@MaxElev)" & Environment.NewLine &
						"           tmp_Restant.*" & Environment.NewLine &
						"    FROM tmp_Restant" & Environment.NewLine &
						"    WHERE (Cheptel LIKE @Departement)" & Environment.NewLine &
						"    ORDER BY Cheptel;" & Environment.NewLine & Environment.NewLine &
						"END")

	End Sub

End Class
End Namespace
