Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Moves the schema from version 34 to 35 by redefining the mass-print search procedure for fee
''' invoices.
''' </summary>
Friend NotInheritable Class Version0034To0035Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' Builds the updater with a new InterServicesDataChecker and the instance returned by
    ''' InterServicesDataWorker.NewInstance, and declares the version pair it handles. It takes no
    ''' arguments, so every instance runs the same fixed step.
    ''' </summary>
    Public Sub New()
        ' The source version 34 and the target 35 must stay in step with the neighbouring
        ' updaters. Version0035To0036Updater starts at 35, so changing either number here breaks
        ' the chain between the two steps.
        MyBase.New(InterServicesDataWorker.NewInstance, _
                   New InterServicesDataChecker, _
                   34, 35)
    End Sub

    Protected Overrides Sub FillSqlCommands()
        ' Only invoices that are put into billing (DtMiseEnFact set) and not cancelled are
        ' considered. The LEFT JOIN filtered on "IdEditHisto Is Null" drops invoices already
        ' recorded in FAC_EDI_HISTO for this edition and year. A rerun therefore returns only
        ' invoices not yet recorded there. A NULL CategorieCheptelBovin is treated as 'HCP'. TOP
        ' is applied after the ORDER BY, so a cap keeps the first rows in that order. The result
        ' holds only FAC_COMPL_COTISATION columns, with one row per matching invoice. The
        ' semicolon that ends the @MaxTiers line is required, because a WITH clause must follow a
        ' terminated statement.
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_cherche_edit_masse_cotisation" & Environment.NewLine & _
                        "       @idEdit int," & Environment.NewLine & _
                        "       @CdAnnee Char(2)," & Environment.NewLine & _
                        "       @Departement varchar(3)," & Environment.NewLine & _
                        "       @AdhCPL bit," & Environment.NewLine & _
                        "       @AdhCPV bit," & Environment.NewLine & _
                        "       @AdhHCP bit," & Environment.NewLine & _
                        "       @AdhCPLV bit," & Environment.NewLine & _
                        "       @CdTypeCotisation int," & Environment.NewLine & _
                        "       @MaxTiers int," & Environment.NewLine & _
                        "       @TypeFacture char(1)" & Environment.NewLine & _
                        "AS" & Environment.NewLine & _
                        "BEGIN" & Environment.NewLine & _
                        Environment.NewLine & _
                        "     IF ((@MaxTiers=0) OR (@MaxTiers is Null)) SELECT @MaxTiers=100000;" & Environment.NewLine & _
                        Environment.NewLine & _
                        "     WITH" & Environment.NewLine & _
                        "     tmp_Facture /* Table temporaire des factures pour lesquelle l'édition de masse doit être vérifiée */" & Environment.NewLine & _
                        "     AS (" & Environment.NewLine & _
                        "         SELECT f.IdFacture," & Environment.NewLine & _
                        "                f.NumTiers," & Environment.NewLine & _
                        "                c.IdComplCotisation," & Environment.NewLine & _
                        "                t.CategorieCheptelBovin" & Environment.NewLine & _
                        "         FROM dbo.FAC_FACTURE f" & Environment.NewLine & _
                        "         INNER JOIN dbo.V_TIERS_DernierePeriode t" & Environment.NewLine & _
                        "         ON ((f.TypeTiers = t.TypeTiers) AND (f.CpTiers = t.PaysTiers) AND (f.NumTiers = t.NumTiers))" & Environment.NewLine & _
                        "         INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine & _
                        "         ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine & _
                        "         WHERE (" & Environment.NewLine & _
                        "                (c.CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine & _
                        "                 AND" & Environment.NewLine & _
                        "                (f.Annee=@CdAnnee)" & Environment.NewLine & _
                        "                 AND" & Environment.NewLine & _
                        "                (f.DtMiseEnFact Is Not Null)" & Environment.NewLine & _
                        "                 AND" & Environment.NewLine & _
                        "                (f.Annule=0)" & Environment.NewLine & _
                        "                 AND" & Environment.NewLine & _
                        "                (f.TypeFacture=@TypeFacture)" & Environment.NewLine & _
                        "                 AND" & Environment.NewLine & _
                        "                (" & Environment.NewLine & _
                        "                 ((@TypeFacture='F') AND (f.NbPaiements=0)) -- Une facture doit n'avoir aucun paiement" & Environment.NewLine & _
                        "                  OR" & Environment.NewLine & _
                        "                 ((@TypeFacture='P') AND (f.NumTitre IS NOT NULL)) -- Un prélèvement doit avoir un n° de titre" & Environment.NewLine & _
                        "                )" & Environment.NewLine & _
                        "               )" & Environment.NewLine & _
                        "        )," & Environment.NewLine & _
                        "     tmp_Editions /* Création de la table temporaire contenant les éditions de masse relatives à un type d'édition*/" & Environment.NewLine & _
                        "     AS (" & Environment.NewLine & _
                        "         SELECT *" & Environment.NewLine & _
                        "         FROM tmp_Facture" & Environment.NewLine & _
                        "              LEFT JOIN" & Environment.NewLine & _
                        "                   (SELECT IdEditHisto," & Environment.NewLine & _
                        "                           ExtLinkID" & Environment.NewLine & _
                        "                    FROM dbo.FAC_EDI_HISTO" & Environment.NewLine & _
                        "                    WHERE ((TypeEdition=1)" & Environment.NewLine & _
                        "                          AND" & Environment.NewLine & _
                        "                          (CdEdition=@idEDit)" & Environment.NewLine & _
                        "                          AND" & Environment.NewLine & _
                        "                          (ExtLinkType=1)" & Environment.NewLine & _
                        "                          AND" & Environment.NewLine & _
                        "                          (CdAnnee = @CdAnnee))" & Environment.NewLine & _
                        "                   ) AS edit" & Environment.NewLine & _
                        "         ON tmp_Facture.IdFacture = edit.ExtLinkID" & Environment.NewLine & _
                        "         WHERE edit.IdEditHisto Is Null" & Environment.NewLine & _
                        "        )," & Environment.NewLine & _
                        "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine & _
                        "     AS (" & Environment.NewLine & _
                        "         SELECT *" & Environment.NewLine & _
                        "         FROM tmp_Editions" & Environment.NewLine & _
                        "         WHERE (" & Environment.NewLine & _
                        "                ((CategorieCheptelBovin='CPL') AND (@AdhCPL=1))" & Environment.NewLine & _
                        "                OR" & Environment.NewLine & _
                        "                ((CategorieCheptelBovin='CPV') AND (@AdhCPV=1))" & Environment.NewLine & _
                        "                OR" & Environment.NewLine & _
                        "                (((CategorieCheptelBovin='HCP') OR (CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine & _
                        "                OR" & Environment.NewLine & _
                        "                ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1))" & Environment.NewLine & _
                        "               )" & Environment.NewLine & _
                        "               AND (NumTiers LIKE @Departement)" & Environment.NewLine & _
                        "        )" & Environment.NewLine & _
                        Environment.NewLine & _
                        "     /* Renvoi des données */" & Environment.NewLine & _
                        "     SELECT TOP (@MaxTiers)" & Environment.NewLine & _
                        "            c.*" & Environment.NewLine & _
                        "     FROM tmp_FiltreCategorie" & Environment.NewLine & _
                        "     INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine & _
                        "     ON c.IdComplCotisation = tmp_FiltreCategorie.IdComplCotisation" & Environment.NewLine & _
                        "     ORDER BY CpTiers, NumTiers;" & Environment.NewLine & _
                        Environment.NewLine & _
                        "END")

    End Sub

End Class
End Namespace
