Option Strict On

Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
    ''' <summary>
    ''' Replaces a stored procedure in the SQL Server schema as one version step. The procedure
    ''' lists each Cheptel with PRD rows of species code O or C active at a given date that has no
    ''' FAC_COMPL_COTISATION row yet for a given contribution type. The constructor passes the
    ''' version pair to the base updater. FillSqlCommands queues a drop and then a create through
    ''' the base class's enqueue methods. The procedure text is built as one string joined with
    ''' Environment.NewLine, so the CREATE goes out as a single statement.
    ''' </summary>
    Friend NotInheritable Class Version0020To0021Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' The base class receives a fresh data worker and a checker together with the source and
        ''' target versions. FillSqlCommands below supplies the statements for this step.
        ''' </summary>
        Public Sub New()
            ' Moves the schema from version 20 to 21.
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 20, 21)
        End Sub

#Region " FillSqlCommands "
        Protected Overrides Sub FillSqlCommands()
            ' Dropped before the create because CREATE PROCEDURE fails when a procedure of that
            ' name already exists, so this must stay queued first.
            MyBase.EnqueueDropProcedure("ede.sp_extract_cheptel_for_cotisation_OC", True)
            ' @Departement is compared with LIKE, so the caller supplies the wildcard pattern; at
            ' varchar(3), a value such as '35%' fits, but a longer one is truncated.
            MyBase.EnqueueWithInfo(
                  "CREATE PROCEDURE ede.sp_extract_cheptel_for_cotisation_OC" & Environment.NewLine &
                  "       @CdTypeCotisation int," & Environment.NewLine &
                  "       @DtActifOC datetime," & Environment.NewLine &
                  "       @OnlyActifDtJour bit," & Environment.NewLine &
                  "       @Departement varchar(3)" & Environment.NewLine &
                  "AS" & Environment.NewLine &
                  "BEGIN" & Environment.NewLine & Environment.NewLine &
                  "     WITH" & Environment.NewLine &
                  "     tmp_Actifs /* Recherche des éleveurs OC actifs à la date */" & Environment.NewLine &
                  "     AS (" & Environment.NewLine &
                  "         SELECT Cheptel," & Environment.NewLine &
                  "                Count(Espece) AS NombreEspeces" & Environment.NewLine &
                  "         FROM belterex.PRD" & Environment.NewLine &
                  "         WHERE ((Espece IN ('O','C'))" & Environment.NewLine &
                  "            And (TDDebPr <= @DtActifOC)" & Environment.NewLine &
                  "            And (" & Environment.NewLine &
                  "                 ((@OnlyActifDtJour=0) And ((TDFinPr > @DtActifOC) or (TDFinPr IS NULL)))" & Environment.NewLine &
                  "                 or" & Environment.NewLine &
                  "                 ((@OnlyActifDtJour=1) And (TDFinPr IS NULL))" & Environment.NewLine &
                  "                )" & Environment.NewLine &
                  "               )" & Environment.NewLine &
                  "         GROUP BY Cheptel" & Environment.NewLine &
                  "        )," & Environment.NewLine &
                  "     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" & Environment.NewLine &
                  "     AS (" & Environment.NewLine &
                  "         SELECT *" & Environment.NewLine &
                  "         FROM tmp_Actifs l" & Environment.NewLine &
                  "         LEFT JOIN (SELECT IdComplCotisation, NumTiers" & Environment.NewLine &
                  "                    FROM INTER_SERVICES.dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                  "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" & Environment.NewLine &
                  "         ON l.Cheptel=co.NumTiers" & Environment.NewLine &
                  "         WHERE co.IdComplCotisation IS NULL" & Environment.NewLine &
                  "        )" & Environment.NewLine & Environment.NewLine &
                  "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine &
                  "     SELECT c.*" & Environment.NewLine &
                  "     FROM tmp_FiltreCotisation f" & Environment.NewLine &
                  "     INNER JOIN belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine &
                  "     ON f.Cheptel=c.NumTiers" & Environment.NewLine &
                  "     WHERE f.Cheptel LIKE @Departement" & Environment.NewLine &
                  "     ORDER BY c.NumTiers;" & Environment.NewLine &
                  Environment.NewLine &
                  "END"
            )
        End Sub
#End Region

    End Class
End Namespace
