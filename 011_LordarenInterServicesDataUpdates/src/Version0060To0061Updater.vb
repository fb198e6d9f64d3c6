' Moves the schema from version 60 to 61 by queuing a single redefinition of
' sp_extract_cheptel_for_cotisation_Volaille.
Namespace Lordaren.InterServices.Data.Updates
    Friend NotInheritable Class Version0060To0061Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' 60 and 61 are the source and target versions handed to the base updater, along with a
        ''' new worker instance and checker.
        ''' </summary>
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker, 60, 61)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            ' Collects each distinct Cheptel in CVO_LISTE_VOLAILLE that has a positive Quantite
            ' and a period overlapping @DtMin..@DtMax (start on or before @DtMax, end missing or
            ' on or after @DtMin). The LEFT JOIN with its IS NULL test then drops any cheptel that
            ' already has a FAC_COMPL_COTISATION row for @CdTypeCotisation. The rest come back as
            ' rows of the view in the EDE database, ordered by NumTiers. @FiltreCheptel is a LIKE
            ' pattern: '%' keeps every cheptel, and NULL returns nothing. WITH is the body's first
            ' statement, so any statement added before it must end with a semicolon.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_extract_cheptel_for_cotisation_Volaille" & Environment.NewLine &
                            "       @CdTypeCotisation int," & Environment.NewLine &
                            "       @DtMin datetime," & Environment.NewLine &
                            "       @DtMax datetime," & Environment.NewLine &
                            "       @FiltreCheptel varchar(8)" & Environment.NewLine &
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
                            "         LEFT JOIN (SELECT IdComplCotisation, NumTiers" & Environment.NewLine &
                            "                    FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                            "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" & Environment.NewLine &
                            "         ON v.Cheptel=co.NumTiers" & Environment.NewLine &
                            "         WHERE co.IdComplCotisation IS NULL" & Environment.NewLine &
                            "        )" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine &
                            "     SELECT c.*" & Environment.NewLine &
                            "     FROM tmp_FiltreCotisation f" & Environment.NewLine &
                            "     INNER JOIN EDE.belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine &
                            "     ON f.Cheptel=c.NumTiers" & Environment.NewLine &
                            "     WHERE f.Cheptel LIKE @FiltreCheptel" & Environment.NewLine &
                            "     ORDER BY c.NumTiers;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub

    End Class
End Namespace
