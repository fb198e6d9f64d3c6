Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
''' <summary>
''' Moves the schema from version 24 to 25. Both extraction procedures are restated in full so that
''' a herd whose belterex.CHS Categorie is NULL counts with HCP.
''' </summary>
Friend NotInheritable Class Version0024To0025Updater
	Inherits BaseSqlServerUpdater

	''' <summary>
	''' Passes the base class a worker from EdeDataWorker.NewInstance and a freshly created
	''' EdeDataChecker, together with the source and target schema versions. Each updater therefore
	''' holds its own checker object.
	''' </summary>
	Public Sub New()
		' 24 and 25 repeat the versions in the class name and must be changed together with it.
		MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 24, 25)
	End Sub

	Protected Overrides Sub FillSqlCommands()

		' ALTER keeps the procedure's permissions and requires the procedure created at the 23
		' step to exist. ALTER replaces the whole body, so any part left out here would be lost.
		' Without the IS NULL test a NULL Categorie matches no branch, because NULL='HCP' is
		' unknown, and such herds are never extracted; with it they follow @AdhHCP. With @AdhHCP=0
		' and @AdhCPL=1 only CPL herds come back. With @AdhHCP=1, HCP herds and herds without a
		' category come back.
		EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_LivreBovins" & Environment.NewLine &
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
						"               (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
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

		' Same NULL Categorie rule as in the LivreBovins body, applied to the QVAE-based
		' selection; the rest of the body matches LivreBovins apart from the qualifying source.
		EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_SuiviAPCA" & Environment.NewLine &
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
						"               (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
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

	End Sub

End Class
End Namespace
