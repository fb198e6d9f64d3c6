Namespace Lordaren.Elevage.Data.Updates

    ''' <summary>
    ''' Upgrade step from schema 32 to 33. It adds a per-user column lookup procedure and redefines
    ''' the three procedures that select herds for membership-fee billing.
    ''' </summary>
    Friend NotInheritable Class Version0032To0033Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' The constructor passes the same kinds of collaborators as Version0031To0032Updater: a
        ''' worker from EdeDataWorker.NewInstance and a new EdeDataChecker. Only the version pair
        ''' and the SQL queued in FillSqlCommands tell the two steps apart.
        ''' </summary>
        Public Sub New()
            ' 32 must equal the target version of Version0031To0032Updater, and 33 is the version
            ' the next updater must start from.
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 32, 33)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            ' CREATE fails if the procedure already exists, so this step cannot be run twice on
            ' the same database. It returns the rows for program @CdProg and user @NomUtil. When
            ' @WithNX is 1, it also returns every row of program 'NX', whatever the user. A NULL
            ' @NomUtil matches no user row. The inner join drops rows whose CdElement has no
            ' matching element, and SELECT * returns the columns of both tables. Rows are sorted
            ' by NumColonne, then NumLigne.
            EnqueueWithInfo("CREATE PROCEDURE progs.sp_getcol_MAJIC_PROG_ProgrammeUtilisateur" & Environment.NewLine &
                        "       @CdProg char(2)," & Environment.NewLine &
                        "       @NomUtil varchar(20)," & Environment.NewLine &
                        "       @WithNX bit" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        "  SELECT * FROM progs.MAJIC_PROG" & Environment.NewLine &
                        "  INNER JOIN progs.MAJIC_ELEMENTS ON (progs.MAJIC_PROG.CdElement = progs.MAJIC_ELEMENTS.IdElement)" & Environment.NewLine &
                        "  WHERE (" & Environment.NewLine &
                        "         ((CdProg=@CdProg) AND (NomUtil=@NomUtil))" & Environment.NewLine &
                        "         OR" & Environment.NewLine &
                        "         ((CdProg='NX') AND (@WithNX=1))" & Environment.NewLine &
                        "        )" & Environment.NewLine &
                        "  ORDER BY NumColonne ASC, NumLigne ASC;" & Environment.NewLine &
                        "END")

            ' sp_extract_cheptel_for_cotisation_LivreBovins
            EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_LivreBovins" & Environment.NewLine &
                        "       @CdTypeCotisation int," & Environment.NewLine &
                        "       @DtFinLivre datetime," & Environment.NewLine &
                        "       @AdhHCP bit," & Environment.NewLine &
                        "       @AdhCPL bit," & Environment.NewLine &
                        "       @AdhCPV bit," & Environment.NewLine &
                        "       @AdhCPLV bit," & Environment.NewLine &
                        "       @FiltreCheptel varchar(8)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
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
                        "        )" & Environment.NewLine &
                        Environment.NewLine &
                        "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine &
                        "     SELECT c.*" & Environment.NewLine &
                        "     FROM tmp_FiltreCategorie f" & Environment.NewLine &
                        "     INNER JOIN belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine &
                        "     ON f.Cheptel=c.NumTiers" & Environment.NewLine &
                        "     WHERE f.Cheptel LIKE @FiltreCheptel" & Environment.NewLine &
                        "     ORDER BY c.NumTiers;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")

            ' sp_extract_cheptel_for_cotisation_OC
            EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_OC" & Environment.NewLine &
                        "       @CdTypeCotisation int," & Environment.NewLine &
                        "       @DtActifOC datetime," & Environment.NewLine &
                        "       @OnlyActifDtJour bit," & Environment.NewLine &
                        "       @FiltreCheptel varchar(8)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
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
                        "        )" & Environment.NewLine &
                        Environment.NewLine &
                        "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine &
                        "     SELECT c.*" & Environment.NewLine &
                        "     FROM tmp_FiltreCotisation f" & Environment.NewLine &
                        "     INNER JOIN belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine &
                        "     ON f.Cheptel=c.NumTiers" & Environment.NewLine &
                        "     WHERE f.Cheptel LIKE @FiltreCheptel" & Environment.NewLine &
                        "     ORDER BY c.NumTiers;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")

            ' sp_extract_cheptel_for_cotisation_SuiviAPCA
            EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_SuiviAPCA" & Environment.NewLine &
                        "       @CdTypeCotisation int," & Environment.NewLine &
                        "       @TrimestreSuiviAPCA varchar(6)," & Environment.NewLine &
                        "       @AdhHCP bit," & Environment.NewLine &
                        "       @AdhCPL bit," & Environment.NewLine &
                        "       @AdhCPV bit," & Environment.NewLine &
                        "       @AdhCPLV bit," & Environment.NewLine &
                        "       @FiltreCheptel varchar(8)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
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
                        "        )" & Environment.NewLine &
                        Environment.NewLine &
                        "     /* Renvoi du resultat sous forme d'enregistrements belterex.V_CheptelAsTiers_DernierDet */" & Environment.NewLine &
                        "     SELECT c.*" & Environment.NewLine &
                        "     FROM tmp_FiltreCategorie f" & Environment.NewLine &
                        "     INNER JOIN belterex.V_CheptelAsTiers_DernierDet c" & Environment.NewLine &
                        "     ON f.Cheptel=c.NumTiers" & Environment.NewLine &
                        "     WHERE f.Cheptel LIKE @FiltreCheptel" & Environment.NewLine &
                        "     ORDER BY c.NumTiers;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")
        End Sub

    End Class

End Namespace
