Imports GallaTor.Data

Namespace Lordaren.Elevage.Data.Updates
    ''' <summary>
    ''' Upgrade step that only rewrites two existing cattle contribution check procedures; it
    ''' changes no table.
    ''' </summary>
    Friend NotInheritable Class Version0025To0026Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater


#Region "Constructors"

        ''' <summary>
        ''' Takes no arguments and fixes everything the base updater receives: the worker from
        ''' EdeDataWorker.NewInstance, a new EdeDataChecker, and the version pair. The statements
        ''' themselves come only from FillSqlCommands. Those procedures read tables in the
        ''' INTER_SERVICES database and in the belterex schema, so a change to the worker or the
        ''' checker must keep both sets of objects reachable for this step.
        ''' </summary>
        Public Sub New()
            ' The pair 25, 26 must stay in step with the class name, which states the same from
            ' and to versions.
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker, 25, 26)
        End Sub

#End Region ' Constructors

        ''' <summary>
        ''' Each procedure is enqueued as its own command because SQL Server requires ALTER
        ''' PROCEDURE to be the first statement of its batch, so the two cannot share one string.
        ''' Both use ALTER, so both procedures must already exist at version 25 or the step fails.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The electronic threshold is the stored percentage divided by 100 and held in
            ' decimal(5,2), which keeps two decimals: 25 becomes 0.25, but 12.5 is rounded to
            ' 0.13. An unknown contribution type leaves the threshold at 0. The electronic check
            ' needs a rate above 0 and at most the threshold, so with a threshold of 0 no record
            ' is flagged by it.
            EnqueueWithInfo("ALTER PROCEDURE ede.sp_verif_cotisation_bovine_extraite_LivreBovin" & Environment.NewLine &
                "       @CDTypeCotisation int," & Environment.NewLine &
                "       @DtFinLivre datetime," & Environment.NewLine &
                "       @CotisOK bit," & Environment.NewLine &
                "       @CotisMaisCheptVide bit," & Environment.NewLine &
                "       @CotisCalcDifNb bit," & Environment.NewLine &
                "       @CotisNoRemiseElec bit" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                 Environment.NewLine &
                "     /* Mise à 0 des valeurs nulles */" & Environment.NewLine &
                "     IF (@CotisOK is NULL) SELECT @CotisOK=0;" & Environment.NewLine &
                "     IF (@CotisMaisCheptVide is NULL) SELECT @CotisMaisCheptVide=0;" & Environment.NewLine &
                "     IF (@CotisCalcDifNb is NULL) SELECT @CotisCalcDifNb=0;" & Environment.NewLine &
                "     IF (@CotisNoRemiseElec is NULL) SELECT @CotisNoRemiseElec=0;" & Environment.NewLine &
                Environment.NewLine &
                "     DECLARE @TauxMinRemiseElec decimal(5,2);" & Environment.NewLine &
                "     SET @TauxMinRemiseElec = (SELECT TauxMinRemiseNotifElectronique" & Environment.NewLine &
                "                               FROM INTER_SERVICES.dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                "                               WHERE IdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine &
                "     SET @TauxMinRemiseElec = (ISNULL(@TauxMinRemiseElec,0)/100);" & Environment.NewLine &
                Environment.NewLine &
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
                "        )" & Environment.NewLine &
                Environment.NewLine &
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
                "            OR" & Environment.NewLine &
                "            ((@CotisNoRemiseElec=1) AND (res.TauxNotifElectronique>0) AND (res.TauxNotifElectronique <= @TauxMinRemiseElec))" & Environment.NewLine &
                "           );" & Environment.NewLine &
                Environment.NewLine &
                "END")

            ' This runs the same checks as the LivreBovin procedure, but the computed count is
            ' read from belterex.QVAE for @PeriodeSuivi and criterion 'TBE003' instead of being
            ' counted from movements. Those rows are not grouped, so several QVAE rows for one
            ' herd and period return the contribution record several times. A herd with no such
            ' row gets NULL and misses both count comparisons.
            EnqueueWithInfo("ALTER PROCEDURE [ede].[sp_verif_cotisation_bovine_extraite_SuiviAPCA]" & Environment.NewLine &
                "       @CDTypeCotisation int," & Environment.NewLine &
                "       @PeriodeSuivi varchar(6)," & Environment.NewLine &
                "       @CotisOK bit," & Environment.NewLine &
                "       @CotisMaisCheptVide bit," & Environment.NewLine &
                "       @CotisCalcDifNb bit," & Environment.NewLine &
                "       @CotisNoRemiseElec bit" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                 Environment.NewLine &
                "     /* Mise à 0 des valeurs nulles */" & Environment.NewLine &
                "     IF (@CotisOK is NULL) SELECT @CotisOK=0;" & Environment.NewLine &
                "     IF (@CotisMaisCheptVide is NULL) SELECT @CotisMaisCheptVide=0;" & Environment.NewLine &
                "     IF (@CotisCalcDifNb is NULL) SELECT @CotisCalcDifNb=0;" & Environment.NewLine &
                "     IF (@CotisNoRemiseElec is NULL) SELECT @CotisNoRemiseElec=0;" & Environment.NewLine &
                Environment.NewLine &
                "     DECLARE @TauxMinRemiseElec decimal(5,2);" & Environment.NewLine &
                "     SET @TauxMinRemiseElec = (SELECT TauxMinRemiseNotifElectronique" & Environment.NewLine &
                "                               FROM INTER_SERVICES.dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                "                               WHERE IdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine &
                "     SET @TauxMinRemiseElec = (ISNULL(@TauxMinRemiseElec,0)/100);" & Environment.NewLine &
                Environment.NewLine &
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
                "        )" & Environment.NewLine &
                Environment.NewLine &
                "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                "     SELECT c.*," & Environment.NewLine &
                "            res.NbBovinsCalcule," & Environment.NewLine &
                "            res.NbBovinsDtJour," & Environment.NewLine &
                "            res.TauxNotifElectronique" & Environment.NewLine &
                "     FROM tmpAvecEffectifDtJour res" & Environment.NewLine &
                "     INNER JOIN INTER_SERVICES.dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                "     ON (res.CdComplCotisation=c.IdComplCotisation)" & Environment.NewLine &
                "     WHERE (((@CotisOK=1) AND (res.NbBovins=NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
                "            OR" & Environment.NewLine &
                "            ((@CotisMaisCheptVide=1) AND (res.NbBovinsDtJour is NULL))" & Environment.NewLine &
                "            OR" & Environment.NewLine &
                "            ((@CotisCalcDifNb=1) AND (res.NbBovins<>res.NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine &
                "            OR" & Environment.NewLine &
                "            ((@CotisNoRemiseElec=1) AND (res.TauxNotifElectronique>0) AND (res.TauxNotifElectronique <= @TauxMinRemiseElec))" & Environment.NewLine &
                "           );" & Environment.NewLine &
                Environment.NewLine &
                "END")


        End Sub


    End Class
End Namespace
