Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Upgrade step that redefines sp_getcol_FAC_COMPL_COTISATION and sp_cherche_edit_masse_cotisation.
''' It uses ALTER, so both procedures must already exist in the database being upgraded.
''' </summary>
Friend NotInheritable Class Version0053To0054Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' Takes no parameters, so every instance is set up the same way: the worker returned by
    ''' InterServicesDataWorker.NewInstance, a new InterServicesDataChecker, and the fixed version
    ''' pair all go to BaseSqlServerUpdater here. The SQL for this step is not passed in. It comes
    ''' only from the two ALTER PROCEDURE commands that FillSqlCommands queues below. To change what
    ''' the upgrade does, edit that method; to change where the step sits in the upgrade sequence,
    ''' edit the numbers here.
    ''' </summary>
    Public Sub New()
        ' 53 and 54 are the schema versions this step upgrades from and to. The next step in the
        ' chain has to start from 54.
        MyBase.New(InterServicesDataWorker.NewInstance,
                   New InterServicesDataChecker,
                   53, 54)
    End Sub


#Region " Private Methods "

    ''' <summary>
    ''' Each procedure is queued as its own command because SQL Server requires ALTER PROCEDURE to
    ''' be the first statement in its batch. Both procedures therefore cannot share one string, and
    ''' neither text may contain a GO separator.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        ' @Departement is applied with LIKE, so the caller supplies the pattern: '35%' matches
        ' every NumTiers starting with 35, while '35' alone matches only NumTiers equal to 35. The
        ' pattern has to fit in three characters.
        MyBase.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_COMPL_COTISATION" & System.Environment.NewLine &
                               "       @Annee char(2)," & System.Environment.NewLine &
                               "       @CdTypeCotisation int," & System.Environment.NewLine &
                               "       @Departement varchar(3)," & System.Environment.NewLine &
                               "       @TestMiseEnFact bit," & System.Environment.NewLine &
                               "       @EstMiseEnFact bit," & System.Environment.NewLine &
                               "       @TestDemandeFact bit," & System.Environment.NewLine &
                               "       @EstDemandeFact bit," & System.Environment.NewLine &
                               "       @TestAnnule bit," & System.Environment.NewLine &
                               "       @EstAnnule bit," & System.Environment.NewLine &
                               "       @TestPaye bit," & System.Environment.NewLine &
                               "       @EstPaye bit," & System.Environment.NewLine &
                               "       @AdhHCP bit," & System.Environment.NewLine &
                               "       @AdhCPL bit," & System.Environment.NewLine &
                               "       @AdhCPV bit," & System.Environment.NewLine &
                               "       @AdhCPLV bit" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                               "     --- IDEM dbo.sp_getcol_FAC_FACTURE_Cotisation mais renvoi un type FAC_COMPL_COTISATION" & System.Environment.NewLine &
                               "     --- Tri par NumTiers" & System.Environment.NewLine & System.Environment.NewLine & System.Environment.NewLine &
                               "     WITH" & System.Environment.NewLine &
                               "     tmpListeCot /* Recherche des cotisations selon les critères définis */" & System.Environment.NewLine &
                               "     AS (" & System.Environment.NewLine &
                               "         SELECT IdFacture," & System.Environment.NewLine &
                               "                NumTiers," & System.Environment.NewLine &
                               "                Annule," & System.Environment.NewLine &
                               "                Categorie," & System.Environment.NewLine &
                               "                DtMiseEnFact," & System.Environment.NewLine &
                               "                CdDemandeFact," & System.Environment.NewLine &
                               "                CdComplCotisation," & System.Environment.NewLine &
                               "                NumOrdre," & System.Environment.NewLine &
                               "                ResteAPayer" & System.Environment.NewLine &
                               "         FROM dbo.V_FAC_FACTURE_COTISATION" & System.Environment.NewLine &
                               "         WHERE (" & System.Environment.NewLine &
                               "                (Annee=@Annee)" & System.Environment.NewLine &
                               "                AND" & System.Environment.NewLine &
                               "                (NumTiers like @Departement)" & System.Environment.NewLine &
                               "                AND" & System.Environment.NewLine &
                               "                (" & System.Environment.NewLine &
                               "                 ((CdTypeCotisation=@CdTypeCotisation) AND (@CdTypeCotisation>0)) /* Un type de cotisation en particulier */" & System.Environment.NewLine &
                               "                 OR" & System.Environment.NewLine &
                               "                 (@CdTypeCotisation<=0) /* Tout type de cotisation */" & System.Environment.NewLine &
                               "                )" & System.Environment.NewLine &
                               "               )" & System.Environment.NewLine &
                               "        )," & System.Environment.NewLine &
                               "     tmpFiltreAnnule /* Recherche des cotisations si filtre sur annulation */" & System.Environment.NewLine &
                               "     AS (" & System.Environment.NewLine &
                               "         SELECT *" & System.Environment.NewLine &
                               "         FROM tmpListeCot" & System.Environment.NewLine &
                               "         WHERE ((@TestAnnule=1) AND (Annule=@EstAnnule))" & System.Environment.NewLine &
                               "               OR" & System.Environment.NewLine &
                               "               (@TestAnnule=0)" & System.Environment.NewLine &
                               "        )," & System.Environment.NewLine &
                               "     tmpFiltreMiseEnFact /* Recherche des cotisations si filtre sur mise en facturation */" & System.Environment.NewLine &
                               "     AS (" & System.Environment.NewLine &
                               "         SELECT *" & System.Environment.NewLine &
                               "         FROM tmpFiltreAnnule" & System.Environment.NewLine &
                               "         WHERE (" & System.Environment.NewLine &
                               "                (@TestMiseEnFact=1)" & System.Environment.NewLine &
                               "                AND" & System.Environment.NewLine &
                               "                (" & System.Environment.NewLine &
                               "                 ((@EstMiseEnFact=1) AND (DtMiseEnFact is not null))" & System.Environment.NewLine &
                               "                 OR" & System.Environment.NewLine &
                               "                 ((@EstMiseEnFact=0) AND (DtMiseEnFact is null))" & System.Environment.NewLine &
                               "                )" & System.Environment.NewLine &
                               "               )" & System.Environment.NewLine &
                               "               OR" & System.Environment.NewLine &
                               "               (@TestMiseEnFact=0)" & System.Environment.NewLine &
                               "        )," & System.Environment.NewLine &
                               "     tmpFiltreDemFact /* Recherche des cotisations si filtre sur demande de facturation */" & System.Environment.NewLine &
                               "     AS (" & System.Environment.NewLine &
                               "         SELECT *" & System.Environment.NewLine &
                               "         FROM tmpFiltreMiseEnFact" & System.Environment.NewLine &
                               "         WHERE (" & System.Environment.NewLine &
                               "                (@TestDemandeFact=1)" & System.Environment.NewLine &
                               "                AND" & System.Environment.NewLine &
                               "                (" & System.Environment.NewLine &
                               "                 ((@EstDemandeFact=1) AND (CdDemandeFact is not null))" & System.Environment.NewLine &
                               "                 OR" & System.Environment.NewLine &
                               "                 ((@EstDemandeFact=0) AND (CdDemandeFact is null))" & System.Environment.NewLine &
                               "                )" & System.Environment.NewLine &
                               "               )" & System.Environment.NewLine &
                               "               OR" & System.Environment.NewLine &
                               "               (@TestDemandeFact=0)" & System.Environment.NewLine &
                               "        )," & System.Environment.NewLine &
                               "     tmpFiltrePaye /* Recherche des cotisations si filtre sur paiement */" & System.Environment.NewLine &
                               "     AS (" & System.Environment.NewLine &
                               "         SELECT *" & System.Environment.NewLine &
                               "         FROM tmpFiltreDemFact" & System.Environment.NewLine &
                               "         WHERE (" & System.Environment.NewLine &
                               "                (@TestPaye=1)" & System.Environment.NewLine &
                               "                AND" & System.Environment.NewLine &
                               "                (" & System.Environment.NewLine &
                               "                 ((@EstPaye=1) AND (ResteAPayer=0))" & System.Environment.NewLine &
                               "                 OR" & System.Environment.NewLine &
                               "                 ((@EstPaye=0) AND (ResteAPayer>0))" & System.Environment.NewLine &
                               "                )" & System.Environment.NewLine &
                               "               )" & System.Environment.NewLine &
                               "               OR" & System.Environment.NewLine &
                               "               (@TestPaye=0)" & System.Environment.NewLine &
                               "        )," & System.Environment.NewLine &
                               "     tmp_FiltreCategorie /* Filtrage des catégories */" & System.Environment.NewLine &
                               "     AS (" & System.Environment.NewLine &
                               "         SELECT tmpFiltrePaye.*" & System.Environment.NewLine &
                               "         FROM tmpFiltrePaye" & System.Environment.NewLine &
                               "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & System.Environment.NewLine &
                               "               OR" & System.Environment.NewLine &
                               "               ((Categorie='CPV') AND (@AdhCPV=1))" & System.Environment.NewLine &
                               "               OR" & System.Environment.NewLine &
                               "               (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & System.Environment.NewLine &
                               "               OR" & System.Environment.NewLine &
                               "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & System.Environment.NewLine &
                               "        )" & System.Environment.NewLine & System.Environment.NewLine &
                               "     /* Renvoi des résultats selon les critères */" & System.Environment.NewLine &
                               "     SELECT cot.*" & System.Environment.NewLine &
                               "     FROM dbo.FAC_COMPL_COTISATION cot" & System.Environment.NewLine &
                               "     INNER JOIN tmp_FiltreCategorie cat" & System.Environment.NewLine &
                               "     ON (cat.CdComplCotisation = cot.IdComplCotisation)" & System.Environment.NewLine &
                               "     ORDER BY cot.NumTiers ASC;" & System.Environment.NewLine & System.Environment.NewLine &
                               "END")

        ' When @MaxTiers is 0 or NULL, the row cap becomes 100000. A negative value is not
        ' replaced, and TOP rejects it when the procedure runs.
        MyBase.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_cherche_edit_masse_cotisation" & System.Environment.NewLine &
                               "       @idEdit int," & System.Environment.NewLine &
                               "       @CdAnnee Char(2)," & System.Environment.NewLine &
                               "       @Departement varchar(3)," & System.Environment.NewLine &
                               "       @AdhCPL bit," & System.Environment.NewLine &
                               "       @AdhCPV bit," & System.Environment.NewLine &
                               "       @AdhHCP bit," & System.Environment.NewLine &
                               "       @AdhCPLV bit," & System.Environment.NewLine &
                               "       @CdTypeCotisation int," & System.Environment.NewLine &
                               "       @MaxTiers int," & System.Environment.NewLine &
                               "       @TypeFacture varchar(1)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                               "     IF ((@MaxTiers=0) OR (@MaxTiers is Null)) SELECT @MaxTiers=100000;" & System.Environment.NewLine & System.Environment.NewLine &
                               "     WITH" & System.Environment.NewLine &
                               "     tmp_Facture /* Table temporaire des factures pour lesquelle l'édition de masse doit être vérifiée */" & System.Environment.NewLine &
                               "     AS (" & System.Environment.NewLine &
                               "         SELECT f.IdFacture," & System.Environment.NewLine &
                               "                f.NumTiers," & System.Environment.NewLine &
                               "                c.IdComplCotisation," & System.Environment.NewLine &
                               "                t.CategorieCheptelBovin" & System.Environment.NewLine &
                               "         FROM dbo.FAC_FACTURE f" & System.Environment.NewLine &
                               "         INNER JOIN dbo.V_TIERS_DernierePeriode t" & System.Environment.NewLine &
                               "         ON ((f.TypeTiers = t.TypeTiers) AND (f.CpTiers = t.PaysTiers) AND (f.NumTiers = t.NumTiers))" & System.Environment.NewLine &
                               "         INNER JOIN dbo.FAC_COMPL_COTISATION c" & System.Environment.NewLine &
                               "         ON f.CdComplCotisation = c.IdComplCotisation" & System.Environment.NewLine &
                               "         WHERE (" & System.Environment.NewLine &
                               "                (c.CdTypeCotisation=@CdTypeCotisation)" & System.Environment.NewLine &
                               "                 AND" & System.Environment.NewLine &
                               "                (f.Annee=@CdAnnee)" & System.Environment.NewLine &
                               "                 AND" & System.Environment.NewLine &
                               "                (f.DtMiseEnFact Is Not Null)" & System.Environment.NewLine &
                               "                 AND" & System.Environment.NewLine &
                               "                (f.Annule=0)" & System.Environment.NewLine &
                               "                 AND" & System.Environment.NewLine &
                               "                (f.TypeFacture LIKE @TypeFacture)" & System.Environment.NewLine &
                               "                 AND" & System.Environment.NewLine &
                               "                (" & System.Environment.NewLine &
                               "                 ((f.TypeFacture='F') AND (f.NbPaiements=0)) -- Une facture doit n'avoir aucun paiement" & System.Environment.NewLine &
                               "                  OR" & System.Environment.NewLine &
                               "                 ((f.TypeFacture='P') AND (f.NumTitre IS NOT NULL)) -- Un prélèvement doit avoir un n° de titre" & System.Environment.NewLine &
                               "                )" & System.Environment.NewLine &
                               "               )" & System.Environment.NewLine &
                               "        )," & System.Environment.NewLine &
                               "     tmp_Editions /* Création de la table temporaire contenant les éditions de masse relatives à un type d'édition*/" & System.Environment.NewLine &
                               "     AS (" & System.Environment.NewLine &
                               "         SELECT *" & System.Environment.NewLine &
                               "         FROM tmp_Facture" & System.Environment.NewLine &
                               "              LEFT JOIN" & System.Environment.NewLine &
                               "                   (SELECT IdEditHisto," & System.Environment.NewLine &
                               "                           ExtLinkID" & System.Environment.NewLine &
                               "                    FROM dbo.FAC_EDI_HISTO" & System.Environment.NewLine &
                               "                    WHERE ((TypeEdition=1)" & System.Environment.NewLine &
                               "                          AND" & System.Environment.NewLine &
                               "                          (CdEdition=@idEDit)" & System.Environment.NewLine &
                               "                          AND" & System.Environment.NewLine &
                               "                          (ExtLinkType=1)" & System.Environment.NewLine &
                               "                          AND" & System.Environment.NewLine &
                               "                          (CdAnnee = @CdAnnee))" & System.Environment.NewLine &
                               "                   ) AS edit" & System.Environment.NewLine &
                               "         ON tmp_Facture.IdFacture = edit.ExtLinkID" & System.Environment.NewLine &
                               "         WHERE edit.IdEditHisto Is Null" & System.Environment.NewLine &
                               "        )," & System.Environment.NewLine &
                               "     tmp_FiltreCategorie /* Filtrage des catégories */" & System.Environment.NewLine &
                               "     AS (" & System.Environment.NewLine &
                               "         SELECT *" & System.Environment.NewLine &
                               "         FROM tmp_Editions" & System.Environment.NewLine &
                               "         WHERE (" & System.Environment.NewLine &
                               "                ((CategorieCheptelBovin='CPL') AND (@AdhCPL=1))" & System.Environment.NewLine &
                               "                OR" & System.Environment.NewLine &
                               "                ((CategorieCheptelBovin='CPV') AND (@AdhCPV=1))" & System.Environment.NewLine &
                               "                OR" & System.Environment.NewLine &
                               "                (((CategorieCheptelBovin='HCP') OR (CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))" & System.Environment.NewLine &
                               "                OR" & System.Environment.NewLine &
                               "                ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1))" & System.Environment.NewLine &
                               "               )" & System.Environment.NewLine &
                               "               AND (NumTiers LIKE @Departement)" & System.Environment.NewLine &
                               "        )" & System.Environment.NewLine & System.Environment.NewLine &
                               "     /* Renvoi des données */" & System.Environment.NewLine &
                               "     SELECT TOP (@MaxTiers)" & System.Environment.NewLine &
                               "            c.*" & System.Environment.NewLine &
                               "     FROM tmp_FiltreCategorie" & System.Environment.NewLine &
                               "     INNER JOIN dbo.FAC_COMPL_COTISATION c" & System.Environment.NewLine &
                               "     ON c.IdComplCotisation = tmp_FiltreCategorie.IdComplCotisation" & System.Environment.NewLine &
                               "     ORDER BY CpTiers, NumTiers;" & System.Environment.NewLine & System.Environment.NewLine &
                               "END")

    End Sub

#End Region

End Class
End Namespace
