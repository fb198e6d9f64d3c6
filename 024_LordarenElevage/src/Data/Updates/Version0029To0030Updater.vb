' Replaces two stored procedures in the ede schema that select extracted, not yet invoiced cattle
' contributions and filter them by check flags chosen by the caller. Each procedure builds a chain
' of common table expressions. First come the extracted contributions of one type, then a herd
' count joined onto them, then the current-day herd count. The chain ends by joining the
' complementary contribution rows and applying the OR-ed criteria. The two procedures differ only
' in where the compared count comes from: animal movements at @DtFinLivre, or a QVAE value for
' @PeriodeSuivi.
Imports GallaTor.Data.SQLServer

Namespace Lordaren.Elevage.Data.Updates
  ''' <summary>
  ''' Sealed and Friend, so it cannot be extended and is reachable only inside its assembly; it adds
  ''' just the constructor and the queued statements to BaseSqlServerUpdater.
  ''' </summary>
  Friend NotInheritable Class Version0029To0030Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Takes no arguments, so the updater needs no state from its caller; everything it passes on
    ''' is built here.
    ''' </summary>
    Public Sub New()
      ' Passes a fresh worker from EdeDataWorker.NewInstance, a new EdeDataChecker and the pair 29
      ' and 30, the same numbers the class name carries.
      MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 29, 30)
    End Sub

    ''' <summary>
    ''' Both statements are only queued through EnqueueWithInfo, not run here. They are ALTER
    ''' PROCEDURE statements, so each procedure must already exist in the ede schema when the queue
    ''' is executed. Its new parameter list replaces the old one, and callers must match it.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

      ' NULL flags are set to 0, so a flag left out disables its criterion, and with every flag 0
      ' no row is returned. The minimum rate is a percentage from FAC_TYPE_COTISATION, divided by
      ' 100 into decimal(5,2): 80 gives 0.80, 12.5 rounds to 0.13, and a missing type gives 0,
      ' which no rate can be both above and below. The date count keeps animals entered on or
      ' before @DtFinLivre and not out at it, so one leaving exactly then is excluded. The RIGHT
      ' JOINs keep every contribution; a herd without qualifying movements gets a NULL count,
      ' failing both the equal and different tests.
      EnqueueWithInfo("ALTER PROCEDURE ede.sp_verif_cotisation_bovine_extraite_LivreBovin" & Environment.NewLine _
                      & "       @CDTypeCotisation int," & Environment.NewLine _
                      & "       @DtFinLivre datetime," & Environment.NewLine _
                      & "       @CotisOK bit," & Environment.NewLine _
                      & "       @CotisMaisCheptVide bit," & Environment.NewLine _
                      & "       @CotisCalcDifNb bit," & Environment.NewLine _
                      & "       @CotisNoRemiseElec bit," & Environment.NewLine _
                      & "       @CotisNoSaisieElec bit" & Environment.NewLine _
                      & "AS" & Environment.NewLine _
                      & "BEGIN" & Environment.NewLine _
                      & Environment.NewLine _
                      & "     /* Mise à 0 des valeurs nulles */" & Environment.NewLine _
                      & "     IF (@CotisOK is NULL) SELECT @CotisOK=0;" & Environment.NewLine _
                      & "     IF (@CotisMaisCheptVide is NULL) SELECT @CotisMaisCheptVide=0;" & Environment.NewLine _
                      & "     IF (@CotisCalcDifNb is NULL) SELECT @CotisCalcDifNb=0;" & Environment.NewLine _
                      & "     IF (@CotisNoRemiseElec is NULL) SELECT @CotisNoRemiseElec=0;" & Environment.NewLine _
                      & "     IF (@CotisNoSaisieElec is NULL) SELECT @CotisNoSaisieElec=0;" & Environment.NewLine _
                      & Environment.NewLine _
                      & "     DECLARE @TauxMinRemiseElec decimal(5,2);" & Environment.NewLine _
                      & "     SET @TauxMinRemiseElec = (SELECT TauxMinRemiseNotifElectronique" & Environment.NewLine _
                      & "                               FROM INTER_SERVICES.dbo.FAC_TYPE_COTISATION" & Environment.NewLine _
                      & "                               WHERE IdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine _
                      & "     SET @TauxMinRemiseElec = (ISNULL(@TauxMinRemiseElec,0)/100);" & Environment.NewLine _
                      & Environment.NewLine _
                      & "     WITH" & Environment.NewLine _
                      & "     tmpCotExtraite /* Recherche des cotisations extraites et non mises en facturation */" & Environment.NewLine _
                      & "     AS (" & Environment.NewLine _
                      & "         SELECT *" & Environment.NewLine _
                      & "         FROM INTER_SERVICES.dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine _
                      & "         WHERE ((CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine _
                      & "                AND" & Environment.NewLine _
                      & "                (DtMiseEnFact is Null)" & Environment.NewLine _
                      & "               )" & Environment.NewLine _
                      & "        )," & Environment.NewLine _
                      & "     tmpAvecEffectifLB /* Rajout de l'effectif calculé à @DtFinLivre */" & Environment.NewLine _
                      & "     AS (" & Environment.NewLine _
                      & "         SELECT tmpCotExtraite.*," & Environment.NewLine _
                      & "                effLB.NbBovinsCalcule" & Environment.NewLine _
                      & "         FROM (" & Environment.NewLine _
                      & "               SELECT Cheptel," & Environment.NewLine _
                      & "                      Count(Bovin) AS NbBovinsCalcule" & Environment.NewLine _
                      & "               FROM belterex.MVT" & Environment.NewLine _
                      & "               WHERE ((TDentree<=@DtFinLivre)" & Environment.NewLine _
                      & "                      AND" & Environment.NewLine _
                      & "                      ((TDsortie Is Null) OR (TDsortie>@DtFinLivre))" & Environment.NewLine _
                      & "                     )" & Environment.NewLine _
                      & "               GROUP BY Cheptel" & Environment.NewLine _
                      & "              ) AS effLB" & Environment.NewLine _
                      & "         RIGHT JOIN tmpCotExtraite" & Environment.NewLine _
                      & "         ON (TmpCotExtraite.NumTiers = effLB.Cheptel)" & Environment.NewLine _
                      & "        )," & Environment.NewLine _
                      & "     tmpAvecEffectifDtJour /* Rajout de l'effectif à la date du jour */" & Environment.NewLine _
                      & "     AS (" & Environment.NewLine _
                      & "         SELECT tmpAvecEffectifLB.*," & Environment.NewLine _
                      & "                eff.NbBovinsDtJour" & Environment.NewLine _
                      & "         FROM (" & Environment.NewLine _
                      & "               SELECT Cheptel," & Environment.NewLine _
                      & "                      Count(Bovin) AS NbBovinsDtJour" & Environment.NewLine _
                      & "               FROM belterex.MVT" & Environment.NewLine _
                      & "               WHERE TDsortie Is Null" & Environment.NewLine _
                      & "               GROUP BY Cheptel" & Environment.NewLine _
                      & "              ) AS eff" & Environment.NewLine _
                      & "         RIGHT JOIN tmpAvecEffectifLB" & Environment.NewLine _
                      & "         ON (tmpAvecEffectifLB.NumTiers = eff.Cheptel)" & Environment.NewLine _
                      & "        )" & Environment.NewLine _
                      & Environment.NewLine _
                      & "     /* Renvoi des résultats selon les critères */" & Environment.NewLine _
                      & "     SELECT c.*," & Environment.NewLine _
                      & "            res.NbBovinsCalcule," & Environment.NewLine _
                      & "            res.NbBovinsDtJour," & Environment.NewLine _
                      & "            res.TauxNotifElectronique" & Environment.NewLine _
                      & "     FROM tmpAvecEffectifDtJour res" & Environment.NewLine _
                      & "     INNER JOIN INTER_SERVICES.dbo.FAC_COMPL_COTISATION c" & Environment.NewLine _
                      & "     ON (res.CdComplCotisation=c.IdComplCotisation)" & Environment.NewLine _
                      & "     WHERE (((@CotisOK=1) AND (res.NbBovins=NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine _
                      & "            OR" & Environment.NewLine _
                      & "            ((@CotisMaisCheptVide=1) AND (res.NbBovinsDtJour is NULL))" & Environment.NewLine _
                      & "            OR" & Environment.NewLine _
                      & "            ((@CotisCalcDifNb=1) AND (res.NbBovins<>res.NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine _
                      & "            OR" & Environment.NewLine _
                      & "            ((@CotisNoRemiseElec=1) AND (res.TauxNotifElectronique>0) AND (res.TauxNotifElectronique < @TauxMinRemiseElec))" & Environment.NewLine _
                      & "            OR" & Environment.NewLine _
                      & "            ((@CotisNoSaisieElec=1) AND ((res.NbMvtElectronique=0) OR (res.NbMvtElectronique IS NULL)) AND (res.AvecAboNotifElec=1))" & Environment.NewLine _
                      & "           )" & Environment.NewLine _
                      & "     ORDER BY NumTiers ASC;" & Environment.NewLine _
                      & Environment.NewLine _
                      & "END")

      ' The logic is the same as the LivreBovin check, except for the compared count. Here
      ' NbBovinsCalcule is the Valeur read from belterex.QVAE for exactly @PeriodeSuivi and criterion
      ' 'TBE003', not a count of animals. If a herd has more than one such row, its contributions
      ' are returned once per row. A herd with no such row gets a NULL NbBovinsCalcule and falls
      ' under neither the OK nor the different-count criterion. The current-day count still comes
      ' from MVT, so the empty-herd test does not depend on QVAE.
      EnqueueWithInfo("ALTER PROCEDURE ede.sp_verif_cotisation_bovine_extraite_SuiviAPCA" & Environment.NewLine _
                      & "       @CDTypeCotisation int," & Environment.NewLine _
                      & "       @PeriodeSuivi varchar(6)," & Environment.NewLine _
                      & "       @CotisOK bit," & Environment.NewLine _
                      & "       @CotisMaisCheptVide bit," & Environment.NewLine _
                      & "       @CotisCalcDifNb bit," & Environment.NewLine _
                      & "       @CotisNoRemiseElec bit," & Environment.NewLine _
                      & "       @CotisNoSaisieElec bit" & Environment.NewLine _
                      & "AS" & Environment.NewLine _
                      & "BEGIN" & Environment.NewLine _
                      & Environment.NewLine _
                      & "     /* Mise à 0 des valeurs nulles */" & Environment.NewLine _
                      & "     IF (@CotisOK is NULL) SELECT @CotisOK=0;" & Environment.NewLine _
                      & "     IF (@CotisMaisCheptVide is NULL) SELECT @CotisMaisCheptVide=0;" & Environment.NewLine _
                      & "     IF (@CotisCalcDifNb is NULL) SELECT @CotisCalcDifNb=0;" & Environment.NewLine _
                      & "     IF (@CotisNoRemiseElec is NULL) SELECT @CotisNoRemiseElec=0;" & Environment.NewLine _
                      & "     IF (@CotisNoSaisieElec is NULL) SELECT @CotisNoSaisieElec=0;" & Environment.NewLine _
                      & Environment.NewLine _
                      & "     DECLARE @TauxMinRemiseElec decimal(5,2);" & Environment.NewLine _
                      & "     SET @TauxMinRemiseElec = (SELECT TauxMinRemiseNotifElectronique" & Environment.NewLine _
                      & "                               FROM INTER_SERVICES.dbo.FAC_TYPE_COTISATION" & Environment.NewLine _
                      & "                               WHERE IdTypeCotisation=@CdTypeCotisation);" & Environment.NewLine _
                      & "     SET @TauxMinRemiseElec = (ISNULL(@TauxMinRemiseElec,0)/100);" & Environment.NewLine _
                      & Environment.NewLine _
                      & "     WITH" & Environment.NewLine _
                      & "     tmpCotExtraite /* Recherche des cotisations extraites et non mises en facturation */" & Environment.NewLine _
                      & "     AS (" & Environment.NewLine _
                      & "         SELECT *" & Environment.NewLine _
                      & "         FROM INTER_SERVICES.dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine _
                      & "         WHERE ((CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine _
                      & "                AND" & Environment.NewLine _
                      & "                (DtMiseEnFact is Null)" & Environment.NewLine _
                      & "               )" & Environment.NewLine _
                      & "        )," & Environment.NewLine _
                      & "     tmpAvecEffectifSQ /* Rajout de l'effectif SuiviQualité à @PeriodeSuivi */" & Environment.NewLine _
                      & "     AS (" & Environment.NewLine _
                      & "         SELECT tmpCotExtraite.*," & Environment.NewLine _
                      & "                effSQ.NbBovinsCalcule" & Environment.NewLine _
                      & "         FROM (" & Environment.NewLine _
                      & "               SELECT Cheptel," & Environment.NewLine _
                      & "                      Valeur AS NbBovinsCalcule" & Environment.NewLine _
                      & "               FROM belterex.QVAE" & Environment.NewLine _
                      & "               WHERE ((Periode=@PeriodeSuivi)" & Environment.NewLine _
                      & "                       AND" & Environment.NewLine _
                      & "                      (Critere='TBE003')" & Environment.NewLine _
                      & "                     )" & Environment.NewLine _
                      & "              ) AS effSQ" & Environment.NewLine _
                      & "         RIGHT JOIN tmpCotExtraite" & Environment.NewLine _
                      & "         ON (tmpCotExtraite.NumTiers = effSQ.Cheptel)" & Environment.NewLine _
                      & "        )," & Environment.NewLine _
                      & "     tmpAvecEffectifDtJour /* Rajout de l'effectif à la date du jour */" & Environment.NewLine _
                      & "     AS (" & Environment.NewLine _
                      & "         SELECT tmpAvecEffectifSQ.*," & Environment.NewLine _
                      & "                eff.NbBovinsDtJour" & Environment.NewLine _
                      & "         FROM (" & Environment.NewLine _
                      & "               SELECT Cheptel," & Environment.NewLine _
                      & "                      Count(Bovin) AS NbBovinsDtJour" & Environment.NewLine _
                      & "               FROM belterex.MVT" & Environment.NewLine _
                      & "               WHERE TDsortie Is Null" & Environment.NewLine _
                      & "               GROUP BY Cheptel" & Environment.NewLine _
                      & "              ) AS eff" & Environment.NewLine _
                      & "         RIGHT JOIN tmpAvecEffectifSQ" & Environment.NewLine _
                      & "         ON (tmpAvecEffectifSQ.NumTiers = eff.Cheptel)" & Environment.NewLine _
                      & "        )" & Environment.NewLine _
                      & Environment.NewLine _
                      & "     /* Renvoi des résultats selon les critères */" & Environment.NewLine _
                      & "     SELECT c.*," & Environment.NewLine _
                      & "            res.NbBovinsCalcule," & Environment.NewLine _
                      & "            res.NbBovinsDtJour," & Environment.NewLine _
                      & "            res.TauxNotifElectronique" & Environment.NewLine _
                      & "     FROM tmpAvecEffectifDtJour res" & Environment.NewLine _
                      & "     INNER JOIN INTER_SERVICES.dbo.FAC_COMPL_COTISATION c" & Environment.NewLine _
                      & "     ON (res.CdComplCotisation=c.IdComplCotisation)" & Environment.NewLine _
                      & "     WHERE (((@CotisOK=1) AND (res.NbBovins=NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine _
                      & "            OR" & Environment.NewLine _
                      & "            ((@CotisMaisCheptVide=1) AND (res.NbBovinsDtJour is NULL))" & Environment.NewLine _
                      & "            OR" & Environment.NewLine _
                      & "            ((@CotisCalcDifNb=1) AND (res.NbBovins<>res.NbBovinsCalcule) AND (res.NbBovinsDtJour is not NULL))" & Environment.NewLine _
                      & "            OR" & Environment.NewLine _
                      & "            ((@CotisNoRemiseElec=1) AND (res.TauxNotifElectronique>0) AND (res.TauxNotifElectronique < @TauxMinRemiseElec))" & Environment.NewLine _
                      & "            OR" & Environment.NewLine _
                      & "            ((@CotisNoSaisieElec=1) AND ((res.NbMvtElectronique=0) OR (res.NbMvtElectronique IS NULL)) AND (res.AvecAboNotifElec=1))" & Environment.NewLine _
                      & "           )" & Environment.NewLine _
                      & "     ORDER BY NumTiers ASC;" & Environment.NewLine _
                      & Environment.NewLine _
                      & "END")
    End Sub

  End Class
End Namespace
