' Rewrites three stored procedures in the ede schema that pick the herds to bill for a given
' contribution type. They gain a duplicate filter, a herd-code pattern and, in two of them,
' category flags. FillSqlCommands queues one ALTER PROCEDURE text per procedure for the base
' updater, which the constructor builds with a data worker, a checker and the version pair. All
' three share one shape: a candidate-herd CTE, then a CTE that drops herds already holding a
' contribution of @CdTypeCotisation, then a join to belterex.V_CheptelAsTiers_DernierDet filtered
' by @FiltreCheptel and ordered by NumTiers. As the statements use ALTER, each procedure must
' already exist in the database.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

  Friend NotInheritable Class Version0033To0034Updater : Inherits BaseSqlServerUpdater

#Region "Constructor"

    ''' <summary>
    ''' Takes no parameters; the version pair is fixed in code, so every instance of this class
    ''' describes the same single step.
    ''' </summary>
    Public Sub New()
      ' The integers 33 and 34 go to the base constructor beside the worker and checker. The next
      ' updater in this folder passes 34 and 35, so the second number of one step equals the first
      ' of the next; keep that match when editing either class.
      MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker, 33, 34)
    End Sub

#End Region

#Region "Methods"

    Protected Overrides Sub FillSqlCommands()

      '
      ' Ajout d'option de filtrage dans les extractions
      '
      MyBase.EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_LivreBovins" + Environment.NewLine +
                             "       @CdTypeCotisation int," + Environment.NewLine +
                             "       @DtFinLivre datetime," + Environment.NewLine +
                             "       @AdhHCP bit," + Environment.NewLine +
                             "       @AdhCPL bit," + Environment.NewLine +
                             "       @AdhCPV bit," + Environment.NewLine +
                             "       @AdhCPLV bit," + Environment.NewLine +
                             "       @FiltreCheptel varchar(8)," + Environment.NewLine +
                             "       @AllowDoublon bit" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "BEGIN" + Environment.NewLine +
                             Environment.NewLine +
                             "     WITH" + Environment.NewLine +
                             "     tmp_LivreAnnee /* Recherche des livres des bovins réalisés */" + Environment.NewLine +
                             "     AS (" + Environment.NewLine +
                             "         SELECT c.Cheptel," + Environment.NewLine +
                             "                c.Categorie" + Environment.NewLine +
                             "         FROM belterex.EDI e" + Environment.NewLine +
                             "         INNER JOIN belterex.CHS c" + Environment.NewLine +
                             "         ON c.Cheptel = e.Cheptel" + Environment.NewLine +
                             "         WHERE ((e.NbBovValid > 0)" + Environment.NewLine +
                             "            And ((e.TypDoc='B') or (e.TypDoc='O'))" + Environment.NewLine +
                             "            And (e.TDaFinPer = @DtFinLivre))" + Environment.NewLine +
                             "         GROUP BY c.Cheptel, c.Categorie" + Environment.NewLine +
                             "        )," + Environment.NewLine +
                             "     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" + Environment.NewLine +
                             "     AS (" + Environment.NewLine +
                             "         SELECT *" + Environment.NewLine +
                             "         FROM tmp_LivreAnnee l" + Environment.NewLine +
                             "         LEFT JOIN (SELECT IdComplCotisation, NumTiers" + Environment.NewLine +
                             "                    FROM INTER_SERVICES.dbo.FAC_COMPL_COTISATION" + Environment.NewLine +
                             "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" + Environment.NewLine +
                             "         ON l.Cheptel=co.NumTiers" + Environment.NewLine +
                             "         WHERE ((co.IdComplCotisation IS NULL) AND (@AllowDoublon=0)) OR (@AllowDoublon=1)" + Environment.NewLine +
                             "        )," + Environment.NewLine +
                             "     tmp_FiltreCategorie /* Filtrage des catégories */" + Environment.NewLine +
                             "     AS (" + Environment.NewLine +
                             "         SELECT *" + Environment.NewLine +
                             "         FROM tmp_FiltreCotisation" + Environment.NewLine +
                             "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" + Environment.NewLine +
                             "               OR" + Environment.NewLine +
                             "               ((Categorie='CPV') AND (@AdhCPV=1))" + Environment.NewLine +
                             "               OR" + Environment.NewLine +
                             "               (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" + Environment.NewLine +
                             "               OR" + Environment.NewLine +
                             "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" + Environment.NewLine +
                             "        )" + Environment.NewLine +
                             Environment.NewLine +
                             "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" + Environment.NewLine +
                             "     SELECT c.*" + Environment.NewLine +
                             "     FROM tmp_FiltreCategorie f" + Environment.NewLine +
                             "     INNER JOIN belterex.V_CheptelAsTiers_DernierDet c" + Environment.NewLine +
                             "     ON f.Cheptel=c.NumTiers" + Environment.NewLine +
                             "     WHERE f.Cheptel LIKE @FiltreCheptel" + Environment.NewLine +
                             "     ORDER BY c.NumTiers;" + Environment.NewLine +
                             Environment.NewLine +
                             "END")

      ' Uses the same filters as the book extraction, but the source is belterex.QVAE rows of
      ' criterion 'TBE003' with a positive value for period @TrimestreSuiviAPCA. Only the period
      ' parameter differs, so callers pass the same flags to both.
      MyBase.EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_SuiviAPCA" + Environment.NewLine +
                             "       @CdTypeCotisation int," + Environment.NewLine +
                             "       @TrimestreSuiviAPCA varchar(6)," + Environment.NewLine +
                             "       @AdhHCP bit," + Environment.NewLine +
                             "       @AdhCPL bit," + Environment.NewLine +
                             "       @AdhCPV bit," + Environment.NewLine +
                             "       @AdhCPLV bit," + Environment.NewLine +
                             "       @FiltreCheptel varchar(8)," + Environment.NewLine +
                             "       @AllowDoublon bit" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "BEGIN" + Environment.NewLine +
                             Environment.NewLine +
                             "     WITH" + Environment.NewLine +
                             "     tmp_Moyenne /* Recherche de la moyenne suivi APCA */" + Environment.NewLine +
                             "     AS (" + Environment.NewLine +
                             "         SELECT c.Cheptel," + Environment.NewLine +
                             "                c.Categorie" + Environment.NewLine +
                             "         FROM belterex.QVAE s" + Environment.NewLine +
                             "         INNER JOIN belterex.CHS c" + Environment.NewLine +
                             "         ON c.Cheptel = s.Cheptel" + Environment.NewLine +
                             "         WHERE ((s.Valeur > 0)" + Environment.NewLine +
                             "            AND (s.Critere = 'TBE003')" + Environment.NewLine +
                             "            AND (s.Periode = @TrimestreSuiviAPCA))" + Environment.NewLine +
                             "         GROUP BY c.Cheptel, c.Categorie" + Environment.NewLine +
                             "        )," + Environment.NewLine +
                             "     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" + Environment.NewLine +
                             "     AS (" + Environment.NewLine +
                             "         SELECT *" + Environment.NewLine +
                             "         FROM tmp_Moyenne l" + Environment.NewLine +
                             "         LEFT JOIN (SELECT IdComplCotisation, NumTiers" + Environment.NewLine +
                             "                    FROM INTER_SERVICES.dbo.FAC_COMPL_COTISATION" + Environment.NewLine +
                             "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" + Environment.NewLine +
                             "         ON l.Cheptel=co.NumTiers" + Environment.NewLine +
                             "         WHERE ((co.IdComplCotisation IS NULL) AND (@AllowDoublon=0)) OR (@AllowDoublon=1)" + Environment.NewLine +
                             "        )," + Environment.NewLine +
                             "     tmp_FiltreCategorie /* Filtrage des catégories */" + Environment.NewLine +
                             "     AS (" + Environment.NewLine +
                             "         SELECT *" + Environment.NewLine +
                             "         FROM tmp_FiltreCotisation" + Environment.NewLine +
                             "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" + Environment.NewLine +
                             "               OR" + Environment.NewLine +
                             "               ((Categorie='CPV') AND (@AdhCPV=1))" + Environment.NewLine +
                             "               OR" + Environment.NewLine +
                             "               (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" + Environment.NewLine +
                             "               OR" + Environment.NewLine +
                             "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" + Environment.NewLine +
                             "        )" + Environment.NewLine +
                             Environment.NewLine +
                             "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" + Environment.NewLine +
                             "     SELECT c.*" + Environment.NewLine +
                             "     FROM tmp_FiltreCategorie f" + Environment.NewLine +
                             "     INNER JOIN belterex.V_CheptelAsTiers_DernierDet c" + Environment.NewLine +
                             "     ON f.Cheptel=c.NumTiers" + Environment.NewLine +
                             "     WHERE f.Cheptel LIKE @FiltreCheptel" + Environment.NewLine +
                             "     ORDER BY c.NumTiers;" + Environment.NewLine +
                             Environment.NewLine +
                             "END")

      ' There are no category flags here: every herd with an 'O' or 'C' production in belterex.PRD
      ' that started on or before @DtActifOC is a candidate.
      MyBase.EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_OC" + Environment.NewLine +
                             "       @CdTypeCotisation int," + Environment.NewLine +
                             "       @DtActifOC datetime," + Environment.NewLine +
                             "       @OnlyActifDtJour bit," + Environment.NewLine +
                             "       @FiltreCheptel varchar(8)," + Environment.NewLine +
                             "       @AllowDoublon bit" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "BEGIN" + Environment.NewLine +
                             Environment.NewLine +
                             "     WITH" + Environment.NewLine +
                             "     tmp_Actifs /* Recherche des éleveurs OC actifs à la date */" + Environment.NewLine +
                             "     AS (" + Environment.NewLine +
                             "         SELECT Cheptel," + Environment.NewLine +
                             "                Count(Espece) AS NombreEspeces" + Environment.NewLine +
                             "         FROM belterex.PRD" + Environment.NewLine +
                             "         WHERE ((Espece IN ('O','C'))" + Environment.NewLine +
                             "            And (TDDebPr <= @DtActifOC)" + Environment.NewLine +
                             "            And (" + Environment.NewLine +
                             "                 ((@OnlyActifDtJour=0) And ((TDFinPr > @DtActifOC) or (TDFinPr IS NULL)))" + Environment.NewLine +
                             "                 or" + Environment.NewLine +
                             "                 ((@OnlyActifDtJour=1) And (TDFinPr IS NULL))" + Environment.NewLine +
                             "                )" + Environment.NewLine +
                             "               )" + Environment.NewLine +
                             "         GROUP BY Cheptel" + Environment.NewLine +
                             "        )," + Environment.NewLine +
                             "     tmp_FiltreCotisation /* Filtrage des cotisations déjà générées */" + Environment.NewLine +
                             "     AS (" + Environment.NewLine +
                             "         SELECT *" + Environment.NewLine +
                             "         FROM tmp_Actifs l" + Environment.NewLine +
                             "         LEFT JOIN (SELECT IdComplCotisation, NumTiers" + Environment.NewLine +
                             "                    FROM INTER_SERVICES.dbo.FAC_COMPL_COTISATION" + Environment.NewLine +
                             "                    WHERE CdTypeCotisation=@CdTypeCotisation) AS co" + Environment.NewLine +
                             "         ON l.Cheptel=co.NumTiers" + Environment.NewLine +
                             "         WHERE ((co.IdComplCotisation IS NULL) AND (@AllowDoublon=0)) OR (@AllowDoublon=1)" + Environment.NewLine +
                             "        )" + Environment.NewLine +
                             Environment.NewLine +
                             "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" + Environment.NewLine +
                             "     SELECT c.*" + Environment.NewLine +
                             "     FROM tmp_FiltreCotisation f" + Environment.NewLine +
                             "     INNER JOIN belterex.V_CheptelAsTiers_DernierDet c" + Environment.NewLine +
                             "     ON f.Cheptel=c.NumTiers" + Environment.NewLine +
                             "     WHERE f.Cheptel LIKE @FiltreCheptel" + Environment.NewLine +
                             "     ORDER BY c.NumTiers;" + Environment.NewLine +
                             Environment.NewLine +
                             "END")

    End Sub

#End Region

  End Class

End Namespace
