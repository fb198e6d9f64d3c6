Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' The one script this updater enqueues redefines the procedure so that, after the ages, it
    ''' finds each female's first calving: the earlier of her calves' earliest birth date and her
    ''' earliest FG gestation end, taking the FG date on a tie and whichever one exists when the
    ''' other is NULL. Example: a calf born on day 10 and a gestation ending on day 12 give a
    ''' negative minute difference, so day 10 is kept. Females with neither date are dropped, MVT
    ''' rows with no match on Bovin and CpBovin keep their DtPremVelage, and the two stats
    ''' procedures then run in that order.
    ''' </summary>
    Friend NotInheritable Class Version0008To0009Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' A new BelterexDataChecker is built on each construction, while the worker comes from
        ''' BelterexDataWorker.NewInstance; both go to the base updater together with the version
        ''' range.
        ''' </summary>
        Public Sub New()
            ' This step covers versions 8 to 9, and Version0009To0010Updater continues from 9.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 8, 9)
        End Sub

        ''' <summary>
        ''' Ages are counted in days. AgeEntree is recomputed on every MVT row, and a NULL birth or
        ''' entry date gives NULL. AgeSortie is set only where an exit date exists, so rows without
        ''' one keep their previous value. Example: born 1 March and entered 31 March gives 30.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' This script replaces the whole body of belterex.sp_SPGLAF_VS_MVT. ALTER needs the
            ' procedure to exist already.
            MyBase.EnqueueWithInfo(
                "ALTER PROCEDURE belterex.sp_SPGLAF_VS_MVT" & Environment.NewLine &
                 "AS" & Environment.NewLine &
                 "BEGIN" & Environment.NewLine &
                 Environment.NewLine &
                 "     /* ######################################## */" & Environment.NewLine &
                 "     /* Age à l'entrée et à la sortie */" & Environment.NewLine &
                 "     SET NOCOUNT ON;" & Environment.NewLine &
                 Environment.NewLine &
                 "     UPDATE belterex.MVT" & Environment.NewLine &
                 "     SET belterex.MVT.AgeEntree = DATEDIFF(day,belterex.MVT.TDNais,belterex.MVT.TDentree);" & Environment.NewLine &
                 Environment.NewLine &
                 "     UPDATE belterex.MVT" & Environment.NewLine &
                 "     SET belterex.MVT.AgeSortie = DATEDIFF(day,belterex.MVT.TDNais,belterex.MVT.TDsortie)" & Environment.NewLine &
                 "     WHERE belterex.MVT.TDsortie IS NOT NULL;" & Environment.NewLine &
                 Environment.NewLine &
                 "     SET NOCOUNT OFF;" & Environment.NewLine &
                 Environment.NewLine &
                 Environment.NewLine &
                 "     /* ######################################## */" & Environment.NewLine &
                 "     /* Date de premier vêlage */" & Environment.NewLine &
                 "     SET NOCOUNT ON;" & Environment.NewLine &
                 Environment.NewLine &
                 "     /* Création d'une table temporaire des premiers vêlages */" & Environment.NewLine &
                 "     SELECT MERE.CpBovin," & Environment.NewLine &
                 "            MERE.NumBovin," & Environment.NewLine &
                 "            Min(VEAU.DtNaissance) AS Min_DANAIS," & Environment.NewLine &
                 "            Min(belterex.FG.DtFinGestation) AS Min_DAFIGE," & Environment.NewLine &
                 "            CONVERT(datetime, NULL) AS DatePremVelage" & Environment.NewLine &
                 "    INTO #DtPremVel" & Environment.NewLine &
                 "    FROM belterex.FG" & Environment.NewLine &
                 "    RIGHT JOIN (belterex.BOV AS MERE" & Environment.NewLine &
                 "    LEFT JOIN BELTEREX.BOV AS VEAU" & Environment.NewLine &
                 "    ON ((MERE.NumBovin = VEAU.NumMere) AND (MERE.CpBovin = VEAU.CpMere)))" & Environment.NewLine &
                 "    ON ((belterex.FG.NumMere = MERE.NumBovin) AND (belterex.FG.CpMere = MERE.CpBovin))" & Environment.NewLine &
                 "    WHERE ((MERE.Sexe='F'))" & Environment.NewLine &
                 "    GROUP BY MERE.NumBovin, MERE.CpBovin;" & Environment.NewLine &
                 Environment.NewLine &
                 "    /* Recherche et stockage de la date minimum de vêlage */" & Environment.NewLine &
                 "    UPDATE #DtPremVel" & Environment.NewLine &
                 "    SET DatePremVelage = min_DAFIGE" & Environment.NewLine &
                 "    WHERE (DATEDIFF(minute,min_DAFIGE,min_DANAIS)>=0 AND (min_DANAIS is not NULL) AND (min_DAFIGE is not NULL));" & Environment.NewLine &
                 Environment.NewLine &
                 "    UPDATE #DtPremVel" & Environment.NewLine &
                 "    SET DatePremVelage = min_DANAIS" & Environment.NewLine &
                 "    WHERE (DATEDIFF(minute,min_DAFIGE,min_DANAIS)<0 AND (min_DANAIS is not NULL) AND (min_DAFIGE is not NULL));" & Environment.NewLine &
                 Environment.NewLine &
                 "    UPDATE #DtPremVel" & Environment.NewLine &
                 "    SET DatePremVelage = min_DANAIS" & Environment.NewLine &
                 "    WHERE ((min_DANAIS is not NULL) AND (min_DAFIGE is NULL));" & Environment.NewLine &
                 Environment.NewLine &
                 "    UPDATE #DtPremVel" & Environment.NewLine &
                 "    SET DatePremVelage = min_DAFIGE" & Environment.NewLine &
                 "    WHERE ((min_DANAIS is NULL) AND (min_DAFIGE is not NULL));" & Environment.NewLine &
                 Environment.NewLine &
                 Environment.NewLine &
                 "    /* Suppression des lignes sans date minimum de vêlage */" & Environment.NewLine &
                 "    DELETE FROM #DtPremVel" & Environment.NewLine &
                 "    WHERE (DatePremVelage is null);" & Environment.NewLine &
                 Environment.NewLine &
                 "    /* Mise à jour de MVT.DatePremVelage */" & Environment.NewLine &
                 "    UPDATE belterex.MVT" & Environment.NewLine &
                 "    SET belterex.MVT.DtPremVelage = #DtPremVel.DatePremVelage" & Environment.NewLine &
                 "    FROM belterex.MVT" & Environment.NewLine &
                 "    INNER JOIN #DtPremVel" & Environment.NewLine &
                 "    ON ((belterex.MVT.Bovin = #DtPremVel.NumBovin) AND (belterex.MVT.CpBovin = #DtPremVel.CpBovin));" & Environment.NewLine &
                 Environment.NewLine &
                 "    SET NOCOUNT OFF;" & Environment.NewLine &
                 Environment.NewLine &
                 Environment.NewLine &
                 "    /* ######################################## */" & Environment.NewLine &
                 "    /* Stat Notifs */" & Environment.NewLine &
                 Environment.NewLine &
                 "    EXEC stats.sp_recalc_stat_notif_MVT;" & Environment.NewLine &
                 Environment.NewLine &
                 Environment.NewLine &
                 "    /* ######################################## */" & Environment.NewLine &
                 "    /* Stat stock N98 */" & Environment.NewLine &
                 Environment.NewLine &
                 "    EXEC stats.sp_Calcul_Etat_Stock_N98;" & Environment.NewLine &
                 Environment.NewLine &
                 "END")
        End Sub

    End Class

End Namespace
