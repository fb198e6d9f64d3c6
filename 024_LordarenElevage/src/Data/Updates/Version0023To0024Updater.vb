' Queues the SQL statements that replace the single verification procedure for extracted bovine
' fees with two procedures, one checking against the register head count at a date and one against
' the follow-up value of a period. The constructor gives the base class a data worker, a checker
' and the numbers 23 and 24, which continue the pair used by Version0022To0023Updater.
' FillSqlCommands only enqueues statements: the drop comes first, then the two creates. Both
' procedures take the same three selection flags and return FAC_COMPL_COTISATION columns plus the
' computed and current head counts.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
Friend NotInheritable Class Version0023To0024Updater
	Inherits BaseSqlServerUpdater

	Public Sub New()
		MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 23, 24)
	End Sub

	Protected Overrides Sub FillSqlCommands()

		' Dropping the old name first means that any caller of
		' ede.sp_verif_cotisation_bovine_extraite must move to the LivreBovin or SuiviAPCA variant
		' once this step has run.
		EnqueueDropProcedure("ede.sp_verif_cotisation_bovine_extraite", True)

		' Checks fees of the given type that have no DtMiseEnFact. NULL flags become 0 before use.
		' NbBovinsCalcule counts MVT rows that entered on or before @DtFinLivre and had not left
		' by then, and NbBovinsDtJour counts rows with no exit. Both come in through RIGHT JOINs,
		' so a herd without matching movements gets NULL instead of being dropped. The flags
		' combine with OR. Example: with NbBovins 40, a computed 40 and a current 35, the row
		' falls under @CotisOK, while a computed 38 moves it to @CotisCalcDifNb. With no current
		' movements the row is returned only through @CotisMaisCheptVide.
		EnqueueWithInfo("CREATE PROCEDURE ede.sp_verif_cotisation_bovine_extraite_LivreBovin" & Environment.NewLine &
						"       @CDTypeCotisation int," & Environment.NewLine &
						"       @DtFinLivre datetime," & Environment.NewLine &
						"       @CotisOK bit," & Environment.NewLine &
						"       @CotisMaisCheptVide bit," & Environment.NewLine &
						"       @CotisCalcDifNb bit" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine & Environment.NewLine &
						"     /* Mise à 0 des valeurs nulles */" & Environment.NewLine &
						"     IF (@CotisOK is NULL) SELECT @CotisOK=0;" & Environment.NewLine &
						"     IF (@CotisMaisCheptVide is NULL) SELECT @CotisMaisCheptVide=0;" & Environment.NewLine &
						"     IF (@CotisCalcDifNb is NULL) SELECT @CotisCalcDifNb=0;" & Environment.NewLine & Environment.NewLine &
						"     WITH" & Environment.NewLine &
						"     tmpCotExtraite /* Recherche des cotisations extraites et non mises en facturation */" & Environment.NewLine &
						"     AS (" & Environment.NewLine &
						"         SELECT *" & Environment.NewLine &
						"         FROM INTER_SERVICES.dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
						"         WHERE ((CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
						"                AND" & Environment.NewLine &
						"                (DtMiseEnFact is Null)" & Environment.NewLine &
						"               )" & Environment.NewLine &
						"        )," & Environment.NewLine &
						"     tmpAvecEffectifLB /* Rajout de l'effectif calculé à @DtFinLivre */" & Environment.NewLine &
						"     AS (" & Environment.NewLine &
						"         SELECT tmpCotExtraite.*," & Environment.NewLine &
						"                effLB.NbBovinsCalcule" & Environment.NewLine &
						"         FROM (" & Environment.NewLine &
						"               SELECT Cheptel," & Environment.NewLine &
						"                      Count(Bovin) AS NbBovinsCalcule" & Environment.NewLine &
						"               FROM belterex.MVT" & Environment.NewLine &
						"               WHERE ((TDentree<=@DtFinLivre)" & Environment.NewLine &
						"                      AND" & Environment.NewLine &
						"                      ((TDsortie Is Null) OR (TDsortie>@DtFinLivre))" & Environment.NewLine &
						"                     )" & Environment.NewLine &
						"               GROUP BY Cheptel" & Environment.NewLine &
						"              ) AS effLB" & Environment.NewLine &
						"         RIGHT JOIN tmpCotExtraite" & Environment.NewLine &
						"         ON (TmpCotExtraite.NumTiers = effLB.Cheptel)" & Environment.NewLine &
						"        )," & Environment.NewLine &
						"     tmpAvecEffectifDtJour /* Rajout de l'effectif à la date du jour */" & Environment.NewLine &
						"     AS (" & Environment.NewLine &
						"         SELECT tmpAvecEffectifLB.*," & Environment.NewLine &
						"                eff.NbBovinsDtJour" & Environment.NewLine &
						"         FROM (" & Environment.NewLine &
						"               SELECT Cheptel," & Environment.NewLine &
						"                      Count(Bovin) AS NbBovinsDtJour" & Environment.NewLine &
						"               FROM belterex.MVT" & Environment.NewLine &
						"               WHERE TDsortie Is Null" & Environment.NewLine &
						"               GROUP BY Cheptel" & Environment.NewLine &
						"              ) AS eff" & Environment.NewLine &
						"         RIGHT JOIN tmpAvecEffectifLB" & Environment.NewLine &
						"         ON (tmpAvecEffectifLB.NumTiers = eff.Cheptel)" & Environment.NewLine &
						"        )" & Environment.NewLine & Environment.NewLine &
						"     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
						"     SELECT c.*," & Environment.NewLine &
						"            res.NbBovinsCalcule," & Environment.NewLine &
						"            res.NbBovinsDtJour" & Environment.NewLine &
						"     FROM tmpAvecEffectifDtJour res" & Environment.NewLine &
						"     INNER JOIN INTER_SERVICES.dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
						"     ON (res.CdComplCotisation=c.IdComplCotisation)" & Environment.NewLine &
						"     WHERE (((@CotisOK=1) AND (res.NbBovins=NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
						"            OR" & Environment.NewLine &
						"            ((@CotisMaisCheptVide=1) AND (res.NbBovinsDtJour is NULL))" & Environment.NewLine &
						"            OR" & Environment.NewLine &
						"            ((@CotisCalcDifNb=1) AND (res.NbBovins<>res.NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
						"           );" & Environment.NewLine & Environment.NewLine &
						"END")

		' Differs from the LivreBovin variant only in how NbBovinsCalcule is obtained. Here it is
		' the Valeur of the QVAE row with criterion 'TBE003' for @PeriodeSuivi, taken directly
		' without counting or grouping. When a herd has no such row, NbBovinsCalcule is NULL, so
		' both the equality test and the inequality test are unknown. That row can then appear
		' only under @CotisMaisCheptVide, and only if its current count is also NULL. Everything
		' else, including the current-day count and the flag logic, matches the other procedure,
		' so any change to a shared part has to be made in both.
		EnqueueWithInfo("CREATE PROCEDURE ede.sp_verif_cotisation_bovine_extraite_SuiviAPCA" & Environment.NewLine &
						"       @CDTypeCotisation int," & Environment.NewLine &
						"       @PeriodeSuivi varchar(6)," & Environment.NewLine &
						"       @CotisOK bit," & Environment.NewLine &
						"       @CotisMaisCheptVide bit," & Environment.NewLine &
						"       @CotisCalcDifNb bit" & Environment.NewLine &
						"AS" & Environment.NewLine &
						"BEGIN" & Environment.NewLine & Environment.NewLine &
						"     /* Mise à 0 des valeurs nulles */" & Environment.NewLine &
						"     IF (@CotisOK is NULL) SELECT @CotisOK=0;" & Environment.NewLine &
						"     IF (@CotisMaisCheptVide is NULL) SELECT @CotisMaisCheptVide=0;" & Environment.NewLine &
						"     IF (@CotisCalcDifNb is NULL) SELECT @CotisCalcDifNb=0;" & Environment.NewLine & Environment.NewLine &
						"     WITH" & Environment.NewLine &
						"     tmpCotExtraite /* Recherche des cotisations extraites et non mises en facturation */" & Environment.NewLine &
						"     AS (" & Environment.NewLine &
						"         SELECT *" & Environment.NewLine &
						"         FROM INTER_SERVICES.dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
						"         WHERE ((CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
						"                AND" & Environment.NewLine &
						"                (DtMiseEnFact is Null)" & Environment.NewLine &
						"               )" & Environment.NewLine &
						"        )," & Environment.NewLine &
						"     tmpAvecEffectifSQ /* Rajout de l'effectif SuiviQualité à @PeriodeSuivi */" & Environment.NewLine &
						"     AS (" & Environment.NewLine &
						"         SELECT tmpCotExtraite.*," & Environment.NewLine &
						"                effSQ.NbBovinsCalcule" & Environment.NewLine &
						"         FROM (" & Environment.NewLine &
						"               SELECT Cheptel," & Environment.NewLine &
						"                      Valeur AS NbBovinsCalcule" & Environment.NewLine &
						"               FROM belterex.QVAE" & Environment.NewLine &
						"               WHERE ((Periode=@PeriodeSuivi)" & Environment.NewLine &
						"                       AND" & Environment.NewLine &
						"                      (Critere='TBE003')" & Environment.NewLine &
						"                     )" & Environment.NewLine &
						"              ) AS effSQ" & Environment.NewLine &
						"         RIGHT JOIN tmpCotExtraite" & Environment.NewLine &
						"         ON (tmpCotExtraite.NumTiers = effSQ.Cheptel)" & Environment.NewLine &
						"        )," & Environment.NewLine &
						"     tmpAvecEffectifDtJour /* Rajout de l'effectif à la date du jour */" & Environment.NewLine &
						"     AS (" & Environment.NewLine &
						"         SELECT tmpAvecEffectifSQ.*," & Environment.NewLine &
						"                eff.NbBovinsDtJour" & Environment.NewLine &
						"         FROM (" & Environment.NewLine &
						"               SELECT Cheptel," & Environment.NewLine &
						"                      Count(Bovin) AS NbBovinsDtJour" & Environment.NewLine &
						"               FROM belterex.MVT" & Environment.NewLine &
						"               WHERE TDsortie Is Null" & Environment.NewLine &
						"               GROUP BY Cheptel" & Environment.NewLine &
						"              ) AS eff" & Environment.NewLine &
						"         RIGHT JOIN tmpAvecEffectifSQ" & Environment.NewLine &
						"         ON (tmpAvecEffectifSQ.NumTiers = eff.Cheptel)" & Environment.NewLine &
						"        )" & Environment.NewLine & Environment.NewLine &
						"     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
						"     SELECT c.*," & Environment.NewLine &
						"            res.NbBovinsCalcule," & Environment.NewLine &
						"            res.NbBovinsDtJour" & Environment.NewLine &
						"     FROM tmpAvecEffectifDtJour res" & Environment.NewLine &
						"     INNER JOIN INTER_SERVICES.dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
						"     ON (res.CdComplCotisation=c.IdComplCotisation)" & Environment.NewLine &
						"     WHERE (((@CotisOK=1) AND (res.NbBovins=NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
						"            OR" & Environment.NewLine &
						"            ((@CotisMaisCheptVide=1) AND (res.NbBovinsDtJour is NULL))" & Environment.NewLine &
						"            OR" & Environment.NewLine &
						"            ((@CotisCalcDifNb=1) AND (res.NbBovins<>res.NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
						"           );" & Environment.NewLine & Environment.NewLine &
						"END")

	End Sub

End Class
End Namespace
