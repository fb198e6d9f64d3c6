' Builds the text of four SQL Server stored procedures and hands each one, as a single CREATE
' PROCEDURE string, to EnqueueWithInfo from BaseSqlServerUpdater, so the procedures are queued
' here rather than run. Each string joins its SQL lines with Environment.NewLine. One procedure
' returns edition history rows that still have no reply and were issued before a cutoff date.
' Another counts billable items per account for a given year, organisation and invoice type. The
' last two select invoices through chains of common table expressions, where each step narrows the
' previous one by optional flags or by the absence of mass edition history.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    Partial Friend NotInheritable Class Version0000To0001Updater
        Inherits BaseSqlServerUpdater

        Private Sub sp_Divers()
            'sp_cherche_edit_fact_non_reponse
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_cherche_edit_fact_non_reponse" & Environment.NewLine &
                            "      @idEdit int, -- IDEdition" & Environment.NewLine &
                            "      @CdAnnee char(2), -- Code de l'année" & Environment.NewLine &
                            "      @DtLimite Datetime -- Date en-dessous de laquelle le rappel est généré" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "  SELECT *" & Environment.NewLine &
                            "  FROM dbo.V_FAC_EDI_HISTO" & Environment.NewLine &
                            "  WHERE ((SuiviReponse=1)" & Environment.NewLine &
                            "         AND (CdEdition=@idEdit)" & Environment.NewLine &
                            "         AND (CdAnnee=@CdAnnee)" & Environment.NewLine &
                            "         AND (DtHeEdition<@DtLimite)" & Environment.NewLine &
                            "         AND (CdReponse Is Null))" & Environment.NewLine &
                            "  ORDER BY CpTiers ASC, NumTiers ASC;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            'sp_ElementsAFacturerParComptePourAnneeOrganismeType
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_ElementsAFacturerParComptePourAnneeOrganismeType" & Environment.NewLine &
                            "       @Annee char(2)," & Environment.NewLine &
                            "       @TypeFacture char(1)," & Environment.NewLine &
                            "       @CdOrganisme char(5)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     SELECT dbo.FAC_COMPTES.*," & Environment.NewLine &
                            "            RqNb.NbFactures," & Environment.NewLine &
                            "            @TypeFacture AS TypeFact," & Environment.NewLine &
                            "            @Annee AS CdAnnee" & Environment.NewLine &
                            "     FROM" & Environment.NewLine &
                            "         (SELECT IdCompte," & Environment.NewLine &
                            "                 Count(IDFacture) AS NbFactures" & Environment.NewLine &
                            "          FROM dbo.V_FAC_A_FACTURER" & Environment.NewLine &
                            "          WHERE ((Annee=@Annee)" & Environment.NewLine &
                            "             AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                            "             AND (TypeFacture=@TypeFacture)" & Environment.NewLine &
                            "             AND (DtFinRatt IS NULL))" & Environment.NewLine &
                            "          GROUP BY IdCompte" & Environment.NewLine &
                            "         ) AS RqNb" & Environment.NewLine &
                            "     RIGHT JOIN dbo.FAC_COMPTES" & Environment.NewLine &
                            "           ON RqNb.IdCompte = dbo.FAC_COMPTES.IdCompte;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            'sp_liste_cotisation
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_liste_cotisation" & Environment.NewLine &
                            "       @Annee char(2)," & Environment.NewLine &
                            "       @CdPrestation int," & Environment.NewLine &
                            "       @CdOrganisme varchar(5)," & Environment.NewLine &
                            "       @TestMiseEnFact bit," & Environment.NewLine &
                            "       @EstMiseEnFact bit," & Environment.NewLine &
                            "       @TestDemandeFact bit," & Environment.NewLine &
                            "       @EstDemandeFact bit," & Environment.NewLine &
                            "       @TestAnnule bit," & Environment.NewLine &
                            "       @EstAnnule bit," & Environment.NewLine &
                            "       @TestPaye bit," & Environment.NewLine &
                            "       @EstPaye bit," & Environment.NewLine &
                            "       @AdhHCP bit," & Environment.NewLine &
                            "       @AdhCPL bit," & Environment.NewLine &
                            "       @AdhCPV bit," & Environment.NewLine &
                            "       @AdhCPLV bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     WITH" & Environment.NewLine &
                            "     tmpListeCot /* Recherche des cotisations selon les critères définis */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT dbo.V_FAC_FACTURE.IdFacture," & Environment.NewLine &
                            "                dbo.V_FAC_FACTURE.Annule," & Environment.NewLine &
                            "                dbo.V_FAC_FACTURE.Categorie," & Environment.NewLine &
                            "                dbo.V_FAC_FACTURE.DtMiseEnFact," & Environment.NewLine &
                            "                dbo.V_FAC_FACTURE.CdDemandeFact," & Environment.NewLine &
                            "                dbo.V_FAC_FACTURE.ResteAPayer" & Environment.NewLine &
                            "         FROM dbo.V_FAC_FACTURE" & Environment.NewLine &
                            "         WHERE (" & Environment.NewLine &
                            "                (dbo.V_FAC_FACTURE.Annee=@Annee)" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (" & Environment.NewLine &
                            "                 ((dbo.V_FAC_FACTURE.CdPrestation=@CdPrestation) AND (@CdPrestation>0)) /* Un type de cotisation en particulier */" & Environment.NewLine &
                            "                 OR" & Environment.NewLine &
                            "                 ((dbo.V_FAC_FACTURE.CategoriePrestation='COBOV') AND (@CdPrestation<=0)) /* Tout type de cotisation */" & Environment.NewLine &
                            "                )" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (dbo.V_FAC_FACTURE.CdOrganisme like @CdOrganisme)" & Environment.NewLine &
                            "               )" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmpFiltreAnnule /* Recherche des cotisations si filtre sur annulation */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmpListeCot" & Environment.NewLine &
                            "         WHERE ((@TestAnnule=1) AND (tmpListeCot.Annule=@EstAnnule))" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               (@TestAnnule=0)" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmpFiltreMiseEnFact /* Recherche des cotisations si filtre sur mise en facturation */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmpFiltreAnnule" & Environment.NewLine &
                            "         WHERE (" & Environment.NewLine &
                            "                (@TestMiseEnFact=1)" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (" & Environment.NewLine &
                            "                 ((@EstMiseEnFact=1) AND (tmpFiltreAnnule.DtMiseEnFact is not null))" & Environment.NewLine &
                            "                 OR" & Environment.NewLine &
                            "                 ((@EstMiseEnFact=0) AND (tmpFiltreAnnule.DtMiseEnFact is null))" & Environment.NewLine &
                            "                )" & Environment.NewLine &
                            "               )" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               (@TestMiseEnFact=0)" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmpFiltreDemFact /* Recherche des cotisations si filtre sur demande de facturation */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmpFiltreMiseEnFact" & Environment.NewLine &
                            "         WHERE (" & Environment.NewLine &
                            "                (@TestDemandeFact=1)" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (" & Environment.NewLine &
                            "                 ((@EstDemandeFact=1) AND (tmpFiltreMiseEnFact.CdDemandeFact is not null))" & Environment.NewLine &
                            "                 OR" & Environment.NewLine &
                            "                 ((@EstDemandeFact=0) AND (tmpFiltreMiseEnFact.CdDemandeFact is null))" & Environment.NewLine &
                            "                )" & Environment.NewLine &
                            "               )" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               (@TestDemandeFact=0)" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmpFiltrePaye /* Recherche des cotisations si filtre sur paiement */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmpFiltreDemFact" & Environment.NewLine &
                            "         WHERE (" & Environment.NewLine &
                            "                (@TestPaye=1)" & Environment.NewLine &
                            "                AND" & Environment.NewLine &
                            "                (" & Environment.NewLine &
                            "                 ((@EstPaye=1) AND (tmpFiltreDemFact.ResteAPayer=0))" & Environment.NewLine &
                            "                 OR" & Environment.NewLine &
                            "                 ((@EstPaye=0) AND (tmpFiltreDemFact.ResteAPayer>0))" & Environment.NewLine &
                            "                )" & Environment.NewLine &
                            "               )" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               (@TestPaye=0)" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT tmpFiltrePaye.*" & Environment.NewLine &
                            "         FROM tmpFiltrePaye" & Environment.NewLine &
                            "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               ((Categorie='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
                            "        )" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                            "     SELECT dbo.FAC_FACTURE.*" & Environment.NewLine &
                            "     FROM dbo.FAC_FACTURE" & Environment.NewLine &
                            "     INNER JOIN tmp_FiltreCategorie" & Environment.NewLine &
                            "     ON (tmp_FiltreCategorie.IdFacture = dbo.FAC_FACTURE.IdFacture)" & Environment.NewLine &
                            "     ORDER BY dbo.FAC_FACTURE.NumOrdre ASC;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            'sp_cherche_edit_masse_cotisation
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_cherche_edit_masse_cotisation" & Environment.NewLine &
                            "       @idEdit int," & Environment.NewLine &
                            "       @CdAnnee Char(2)," & Environment.NewLine &
                            "       @AdhCPL bit," & Environment.NewLine &
                            "       @AdhCPV bit," & Environment.NewLine &
                            "       @AdhHCP bit," & Environment.NewLine &
                            "       @AdhCPLV bit," & Environment.NewLine &
                            "       @CdPrestation int," & Environment.NewLine &
                            "       @MaxTiers int" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF ((@MaxTiers=0) OR (@MaxTiers is Null)) SELECT @MaxTiers=100000;" & Environment.NewLine &
                            Environment.NewLine &
                            "     WITH" & Environment.NewLine &
                            "     tmp_Facture /* Table temporaire des factures pour lesquelle l'édition de masse doit être vérifiée */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT dbo.FAC_FACTURE.IdFacture," & Environment.NewLine &
                            "                dbo.TIERS.CategorieCheptelBovin" & Environment.NewLine &
                            "         FROM dbo.FAC_FACTURE" & Environment.NewLine &
                            "              INNER JOIN dbo.TIERS ON ((dbo.FAC_FACTURE.TypeTiers = dbo.TIERS.TypeTiers) AND (dbo.FAC_FACTURE.CpTiers = dbo.TIERS.PaysTiers) AND (dbo.FAC_FACTURE.NumTiers = dbo.TIERS.NumTiers))" & Environment.NewLine &
                            "         WHERE ((dbo.FAC_FACTURE.CdPrestation=@CdPrestation)" & Environment.NewLine &
                            "               AND" & Environment.NewLine &
                            "               (dbo.FAC_FACTURE.Annee=@CdAnnee)" & Environment.NewLine &
                            "               AND" & Environment.NewLine &
                            "               (dbo.FAC_FACTURE.DtMiseEnFact Is Not Null)" & Environment.NewLine &
                            "               AND" & Environment.NewLine &
                            "               (dbo.FAC_FACTURE.Annule=0))" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmp_Editions /* Création de la table temporaire contenant les éditions de masse relatives à un type d'édition*/" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmp_Facture" & Environment.NewLine &
                            "              LEFT JOIN" & Environment.NewLine &
                            "                   (SELECT dbo.FAC_EDI_HISTO.IdEditHisto," & Environment.NewLine &
                            "                           dbo.FAC_EDI_HISTO.ExtLinkID" & Environment.NewLine &
                            "                    FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
                            "                    WHERE ((dbo.FAC_EDI_HISTO.TypeEdition=1)" & Environment.NewLine &
                            "                          AND" & Environment.NewLine &
                            "                          (dbo.FAC_EDI_HISTO.CdEdition=@idEDit)" & Environment.NewLine &
                            "                          AND" & Environment.NewLine &
                            "                          (dbo.FAC_EDI_HISTO.ExtLinkType=1)" & Environment.NewLine &
                            "                          AND" & Environment.NewLine &
                            "                          (dbo.FAC_EDI_HISTO.CdAnnee = @CdAnnee))" & Environment.NewLine &
                            "                   ) AS Editions ON tmp_Facture.IdFacture = Editions.ExtLinkID" & Environment.NewLine &
                            "         WHERE Editions.IdEditHisto Is Null" & Environment.NewLine &
                            "        )," & Environment.NewLine &
                            "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
                            "     AS (" & Environment.NewLine &
                            "         SELECT *" & Environment.NewLine &
                            "         FROM tmp_Editions" & Environment.NewLine &
                            "         WHERE (((CategorieCheptelBovin='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               ((CategorieCheptelBovin='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               ((CategorieCheptelBovin='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
                            "               OR" & Environment.NewLine &
                            "               ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
                            "        )" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Renvoi des données */" & Environment.NewLine &
                            "     SELECT TOP (@MaxTiers)" & Environment.NewLine &
                            "            dbo.FAC_FACTURE.*" & Environment.NewLine &
                            "     FROM tmp_FiltreCategorie" & Environment.NewLine &
                            "          INNER JOIN dbo.FAC_FACTURE ON dbo.FAC_FACTURE.IdFacture = tmp_FiltreCategorie.IdFacture" & Environment.NewLine &
                            "     ORDER BY CpTiers, NumTiers;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub

    End Class
End Namespace
