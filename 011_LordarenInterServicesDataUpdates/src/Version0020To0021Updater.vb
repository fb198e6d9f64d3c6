' Replaces the body of dbo.sp_cherche_edit_masse_cotisation for the step numbered 20 to 21. The
' procedure returns complementary cotisation rows whose invoices have no recorded run of a given
' mass edition. Chained CTEs first gather the invoices of one cotisation type and year whose
' DtMiseEnFact is set and whose Annule is 0, together with the tiers category from
' dbo.V_TIERS_DernierePeriode. The next CTE drops invoices already recorded in dbo.FAC_EDI_HISTO
' for that edition. The last keeps only the requested categories and NumTiers pattern. The
' surviving rows are joined back to dbo.FAC_COMPL_COTISATION and returned as full rows.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Like the other updaters, this class only supplies SQL text and step numbers;
    ''' BaseSqlServerUpdater runs the statements.
    ''' </summary>
    Friend NotInheritable Class Version0020To0021Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"
        ''' <summary>
        ''' In the procedure, a row passes the category filter when its category's flag is 1. A
        ''' category other than CPL, CPV, HCP or CPLV, or a NULL category, never passes whatever the
        ''' flags are. With all four flags at 0, the procedure returns nothing.
        ''' </summary>
        Public Sub New()
            ' The constructor passes 20 and 21, the pair the class name carries.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 20, 21)
        End Sub
#End Region

#Region "Traitement"
        Protected Overrides Sub FillSqlCommands()

            '***********************************************************
            ' Mise à jour de sp_cherche_edit_masse_cotisation
            ' Modification de la vue utilisée pour que la vue par défaut
            ' puisse être modifiée
            '***********************************************************
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_cherche_edit_masse_cotisation" & Environment.NewLine &
                            "       @idEdit int," & Environment.NewLine &
                            "       @CdAnnee Char(2)," & Environment.NewLine &
                            "       @Departement varchar(3)," & Environment.NewLine &
                            "       @AdhCPL bit," & Environment.NewLine &
                            "       @AdhCPV bit," & Environment.NewLine &
                            "       @AdhHCP bit," & Environment.NewLine &
                            "       @AdhCPLV bit," & Environment.NewLine &
                            "       @CdTypeCotisation int," & Environment.NewLine &
                            "       @MaxTiers int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF ((@MaxTiers=0) OR (@MaxTiers is Null)) SELECT @MaxTiers=100000;" & Environment.NewLine &
                            Environment.NewLine &
                            "     WITH" & Environment.NewLine &
                            "     tmp_Facture /* Table temporaire des factures pour lesquelle l'édition de masse doit être vérifiée */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT f.IdFacture," & Environment.NewLine &
                            "                f.NumTiers," & Environment.NewLine &
                            "                c.IdComplCotisation," & Environment.NewLine &
                            "                t.CategorieCheptelBovin" & Environment.NewLine &
                            "         FROM dbo.FAC_FACTURE f" & Environment.NewLine &
                            "         INNER JOIN dbo.V_TIERS_DernierePeriode t" & Environment.NewLine &
                            "         ON ((f.TypeTiers = t.TypeTiers) AND (f.CpTiers = t.PaysTiers) AND (f.NumTiers = t.NumTiers))" & Environment.NewLine &
                            "         INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                            "         ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
                            "         WHERE ((c.CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
                            "               AND" & Environment.NewLine &
                            "               (f.Annee=@CdAnnee)" & Environment.NewLine &
                            "               AND" & Environment.NewLine &
                            "               (f.DtMiseEnFact Is Not Null)" & Environment.NewLine &
                            "               AND" & Environment.NewLine &
                            "               (f.Annule=0))" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmp_Editions /* Création de la table temporaire contenant les éditions de masse relatives à un type d'édition*/" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmp_Facture" & Environment.NewLine &
                            "              LEFT JOIN" & Environment.NewLine &
                            "                   (SELECT IdEditHisto," & Environment.NewLine &
                            "                           ExtLinkID" & Environment.NewLine &
                            "                    FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
                            "                    WHERE ((TypeEdition=1)" & Environment.NewLine &
                            "                          AND" & Environment.NewLine &
                            "                          (CdEdition=@idEDit)" & Environment.NewLine &
                            "                          AND" & Environment.NewLine &
                            "                          (ExtLinkType=1)" & Environment.NewLine &
                            "                          AND" & Environment.NewLine &
                            "                          (CdAnnee = @CdAnnee))" & Environment.NewLine &
                            "                   ) AS edit" & Environment.NewLine &
                            "         ON tmp_Facture.IdFacture = edit.ExtLinkID" & Environment.NewLine &
                            "         WHERE edit.IdEditHisto Is Null" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmp_Editions" & Environment.NewLine &
                            "         WHERE (" & Environment.NewLine &
                            "                ((CategorieCheptelBovin='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                            "                OR" & Environment.NewLine &
                            "                ((CategorieCheptelBovin='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                            "                OR" & Environment.NewLine &
                            "                ((CategorieCheptelBovin='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
                            "                OR" & Environment.NewLine &
                            "                ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1))" & Environment.NewLine &
                            "               )" & Environment.NewLine &
                            "               AND (NumTiers LIKE @Departement)" & Environment.NewLine &
                            "        )" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Renvoi des données */" & Environment.NewLine &
                            "     SELECT TOP (@MaxTiers)" & Environment.NewLine &
                            "            c.*" & Environment.NewLine &
                            "     FROM tmp_FiltreCategorie" & Environment.NewLine &
                            "     INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                            "     ON c.IdComplCotisation = tmp_FiltreCategorie.IdComplCotisation" & Environment.NewLine &
                            "     ORDER BY CpTiers, NumTiers;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub
#End Region

    End Class
End Namespace
