' Replaces the body of the stored procedure dbo.sp_cherche_edit_masse_cotisation as the database
' upgrade step keyed by the numbers 103 and 104. The constructor hands a data worker, a checker
' and those two numbers to BaseSqlServerUpdater, which calls FillSqlCommands to collect the SQL
' text. The procedure returns cotisation complement rows linked to invoices that meet several
' conditions. The invoices must be billed, not cancelled, and of the requested cotisation type and
' year. They must fit the requested mode and have no matching mass-edition history entry. They
' must also fall within the selected herd categories and department pattern.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Friend and NotInheritable, so it is used only inside this assembly, through the
    ''' BaseSqlServerUpdater contract rather than by subclassing.
    ''' </summary>
    Friend NotInheritable Class Version0103To0104Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Passes a fresh InterServicesDataWorker instance, a new InterServicesDataChecker and the
        ''' pair 103, 104 to the base constructor; the pair mirrors the versions in the class name
        ''' and the start of the next step, so the three must be kept in agreement.
        ''' </summary>
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance,
                           New InterServicesDataChecker,
                           103,
                           104)
        End Sub

        ''' <summary>
        ''' Overridden hook where this updater hands its SQL to the base class; here it is a single
        ''' ALTER PROCEDURE batch, which fails if dbo.sp_cherche_edit_masse_cotisation does not
        ''' already exist in the target database.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' The CTEs narrow the rows step by step. An @MaxTiers of 0 or NULL becomes 100000.
            ' tmp_Facture filters by mode: 1 takes every branch, 2 takes unpaid 'F' invoices and 3
            ' every 'P' row. Mode 4 takes unpaid 'F' plus 'P' with CdMuseTitre, 5 'P' with
            ' CdMuseTitre and 6 'P' without it, while 0 or any unlisted value returns nothing.
            ' tmp_Editions drops invoices already logged in FAC_EDI_HISTO for this edition and
            ' year. A NULL category counts as HCP. @Departement is used as a LIKE pattern, so
            ' callers supply their own wildcard, e.g. '75%'. Rows come one per surviving invoice,
            ' ordered by NumeroTiers.
            MyBase.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_cherche_edit_masse_cotisation" & Environment.NewLine &
"       @idEdit int," & Environment.NewLine &
"       @CdAnnee Char(2)," & Environment.NewLine &
"       @Departement varchar(3)," & Environment.NewLine &
"       @AdhCPL bit," & Environment.NewLine &
"       @AdhCPV bit," & Environment.NewLine &
"       @AdhHCP bit," & Environment.NewLine &
"       @AdhCPLV bit," & Environment.NewLine &
"       @CdTypeCotisation int," & Environment.NewLine &
"       @MaxTiers int," & Environment.NewLine &
"       @Mode int" & Environment.NewLine &
"AS" & Environment.NewLine &
"BEGIN" & Environment.NewLine & Environment.NewLine &
"     /* -- @Mode ---------------------------" & Environment.NewLine & Environment.NewLine &
"     Basé sur Enum 'Lordaren.Facturation.UIWorkers.ModeRechercheMasse'" & Environment.NewLine & Environment.NewLine &
"     NonDefini = 0" & Environment.NewLine &
"     Tous = 1" & Environment.NewLine &
"     Facture = 2" & Environment.NewLine &
"     Prelevement = 3" & Environment.NewLine &
"     FactureEtPrelTitre = 4" & Environment.NewLine &
"     PrelTitre = 5" & Environment.NewLine &
"     PrelSansTitre = 6" & Environment.NewLine & Environment.NewLine &
"     --------------------------------------- */" & Environment.NewLine & Environment.NewLine &
"     IF ((@MaxTiers=0) OR (@MaxTiers is Null)) SELECT @MaxTiers=100000;" & Environment.NewLine & Environment.NewLine &
"     WITH" & Environment.NewLine &
"     tmp_Facture /* Table temporaire des factures pour lesquelle l'édition de masse doit être vérifiée */" & Environment.NewLine &
"     AS (" & Environment.NewLine &
"         SELECT f.IdFacture," & Environment.NewLine &
"                f.NumeroTiers," & Environment.NewLine &
"                c.IdComplCotisation," & Environment.NewLine &
"                t.CategorieCheptelBovin" & Environment.NewLine &
"         FROM dbo.FAC_FACTURE f" & Environment.NewLine &
"         INNER JOIN dbo.V_TIERS_DernierePeriode t ON ((f.TypeTiers = t.TypeTiers) AND (f.NumeroTiers = t.NumeroTiers))" & Environment.NewLine &
"         INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
"         WHERE (" & Environment.NewLine &
"                (c.CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
"                 AND" & Environment.NewLine &
"                (f.Annee=@CdAnnee)" & Environment.NewLine &
"                 AND" & Environment.NewLine &
"                (f.DtMiseEnFact Is Not Null)" & Environment.NewLine &
"                 AND" & Environment.NewLine &
"                (f.Annule=0)" & Environment.NewLine &
"                 AND" & Environment.NewLine &
"                (" & Environment.NewLine &
"                 ((f.TypeFacture='F') AND (f.NbPaiements=0) AND (@Mode IN (1,2,4))) -- Une facture doit n'avoir aucun paiement" & Environment.NewLine &
"                  OR" & Environment.NewLine &
"                 ((f.TypeFacture='P') AND (@Mode IN (1,3))) -- Un prélèvement sans test de n° de titre" & Environment.NewLine &
"                  OR" & Environment.NewLine &
"                 ((f.TypeFacture='P') AND (f.CdMuseTitre IS NOT NULL) AND (@Mode IN (1,4,5))) -- Un prélèvement avec un n° de titre" & Environment.NewLine &
"                  OR" & Environment.NewLine &
"                 ((f.TypeFacture='P') AND (f.CdMuseTitre IS NULL) AND (@Mode IN (1,6))) -- Un prélèvement sans un n° de titre" & Environment.NewLine &
"                )" & Environment.NewLine &
"               )" & Environment.NewLine &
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
"                (((CategorieCheptelBovin='HCP') OR (CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
"                OR" & Environment.NewLine &
"                ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1))" & Environment.NewLine &
"               )" & Environment.NewLine &
"               AND (NumeroTiers LIKE @Departement)" & Environment.NewLine &
"        )" & Environment.NewLine & Environment.NewLine &
"     /* Renvoi des données */" & Environment.NewLine &
"     SELECT TOP (@MaxTiers)" & Environment.NewLine &
"            c.*" & Environment.NewLine &
"     FROM tmp_FiltreCategorie" & Environment.NewLine &
"     INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
"     ON c.IdComplCotisation = tmp_FiltreCategorie.IdComplCotisation" & Environment.NewLine &
"     ORDER BY NumeroTiers;" & Environment.NewLine & Environment.NewLine &
"END")

        End Sub

    End Class

End Namespace
