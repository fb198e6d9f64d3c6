' Moves the InterServices database from schema version 80 to 81 by queuing two SQL statements
' through the base SQL Server updater. The first gives the poultry-herd extraction procedure a new
' body, and the second removes the dbo.V_SALARIE view. The constructor supplies the data worker,
' the checker and the version pair. FillSqlCommands only adds statements to the queue in the order
' they must run and does not run any of them itself.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    Friend NotInheritable Class Version0080To0081Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' 80 and 81 are the source and target versions passed to the base class; the next updater
        ''' in this folder starts at 81.
        ''' </summary>
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       80, 81)
        End Sub

        ''' <summary>
        ''' ALTER PROCEDURE needs the procedure to exist already, so this step relies on a schema at
        ''' version 80 that contains it.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The first CTE keeps each Cheptel with a positive Quantite whose period overlaps
            ' @DtMin..@DtMax; a NULL DtFin counts as still open. The second CTE drops herds that
            ' already have a cotisation of type @CdTypeCotisation when @AllowDoublon is 0. When it
            ' is 1, every herd is kept and the LEFT JOIN yields one row per existing cotisation,
            ' so a herd can appear several times. A NULL @AllowDoublon matches neither branch and
            ' returns no rows. @FiltreCheptel is a LIKE pattern, so callers pass wildcards to
            ' widen the match.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_extract_cheptel_for_cotisation_Volaille" & Environment.NewLine &
                            "       @CdTypeCotisation int," & Environment.NewLine &
                            "       @DtMin datetime," & Environment.NewLine &
                            "       @DtMax datetime," & Environment.NewLine &
                            "       @FiltreCheptel varchar(8)," & Environment.NewLine &
                            "       @AllowDoublon bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     WITH" & Environment.NewLine &
                            "     tmp_ListeVolaille /* Recherche éléments Cvo Volailles */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT v.Cheptel" & Environment.NewLine &
                            "         FROM dbo.CVO_LISTE_VOLAILLE v" & Environment.NewLine &
                            "         WHERE ((v.Quantite > 0)" & Environment.NewLine &
                            "            And (v.DtDebut<=@DtMax) AND ((v.DtFin IS NULL) OR (v.DtFin>=@DtMin)))" & Environment.NewLine &
                            "         GROUP BY v.Cheptel" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmp_ListeVolaille v" & Environment.NewLine &
                            "         LEFT JOIN (SELECT IdComplCotisation, NumeroTiers" & Environment.NewLine &
                            "                    FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                            "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" & Environment.NewLine &
                            "         ON v.Cheptel=co.NumeroTiers" & Environment.NewLine &
                            "         WHERE ((co.IdComplCotisation IS NULL) AND (@AllowDoublon=0)) OR (@AllowDoublon=1)" & Environment.NewLine &
                            "        )" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine &
                            "     SELECT c.*" & Environment.NewLine &
                            "     FROM tmp_FiltreCotisation f" & Environment.NewLine &
                            "     INNER JOIN EDE.belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine &
                            "     ON f.Cheptel=c.NumeroTiers" & Environment.NewLine &
                            "     WHERE f.Cheptel LIKE @FiltreCheptel" & Environment.NewLine &
                            "     ORDER BY c.NumeroTiers;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
            ' The view is removed after the procedure change and is not recreated anywhere in this
            ' updater.
            EnqueueDropView("dbo.V_SALARIE", False)
        End Sub

    End Class

End Namespace
