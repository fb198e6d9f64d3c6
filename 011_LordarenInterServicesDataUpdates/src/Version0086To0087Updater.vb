Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates


    ''' <summary>
    ''' This step adds the optional-item activation flag to contribution items, updates their save
    ''' procedure and redefines the invoice search used for bulk mailings.
    ''' </summary>
    Friend NotInheritable Class Version0086To0087Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Each instance gets a fresh worker from InterServicesDataWorker.NewInstance() and its own
        ''' InterServicesDataChecker, and passes both to the base class together with the source and
        ''' target schema numbers.
        ''' </summary>
        Public Sub New()
            ' This step takes the schema from version 86 to 87.
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       86, 87)

        End Sub

        Protected Overrides Sub FillSqlCommands()

            ' Creation de colonne
            EnqueueCreateColumn("dbo", "FAC_TYPE_COTIS_ARTICLES", "FacultatifActive", "bit", False, False, "0")

            ' Modification de procédure stockée
            EnqueueWithInfo(
               "ALTER PROCEDURE dbo.Action_FAC_TYPE_COTIS_ARTICLES" & Environment.NewLine &
               "       @MODE char(1)," & Environment.NewLine &
               "       @IdTypeCotisationArticle int OUTPUT," & Environment.NewLine &
               "       @CdTypeCotisation int," & Environment.NewLine &
               "       @ModeDecompte varchar(4)," & Environment.NewLine &
               "       @CdTarifArticle int," & Environment.NewLine &
               "       @QuantiteFixe decimal(9, 3)," & Environment.NewLine &
               "       @Facultatif bit," & Environment.NewLine &
               "       @FacultatifActive bit" & Environment.NewLine &
               "AS" & Environment.NewLine &
               "BEGIN" & Environment.NewLine &
               "     IF (@MODE='I')" & Environment.NewLine &
               "            BEGIN" & Environment.NewLine &
               "            INSERT INTO dbo.FAC_TYPE_COTIS_ARTICLES" & Environment.NewLine &
               "                   (CdTypeCotisation," & Environment.NewLine &
               "                    ModeDecompte," & Environment.NewLine &
               "                    CdTarifArticle," & Environment.NewLine &
               "                    QuantiteFixe," & Environment.NewLine &
               "                    Facultatif," & Environment.NewLine &
               "                    FacultatifActive)" & Environment.NewLine &
               "            VALUES" & Environment.NewLine &
               "                   (@CdTypeCotisation," & Environment.NewLine &
               "                    @ModeDecompte," & Environment.NewLine &
               "                    @CdTarifArticle," & Environment.NewLine &
               "                    @QuantiteFixe," & Environment.NewLine &
               "                    @Facultatif," & Environment.NewLine &
               "                    @FacultatifActive);" & Environment.NewLine &
               "            SET @IdTypeCotisationArticle = SCOPE_IDENTITY();" & Environment.NewLine &
               "            END" & Environment.NewLine & Environment.NewLine &
               "     IF (@MODE='U')" & Environment.NewLine &
               "            UPDATE dbo.FAC_TYPE_COTIS_ARTICLES" & Environment.NewLine &
               "            SET CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
               "                ModeDecompte=@ModeDecompte," & Environment.NewLine &
               "                CdTarifArticle=@CdTarifArticle," & Environment.NewLine &
               "                QuantiteFixe=@QuantiteFixe," & Environment.NewLine &
               "                Facultatif=@Facultatif," & Environment.NewLine &
               "                FacultatifActive=@FacultatifActive" & Environment.NewLine &
               "            WHERE IdTypeCotisationArticle=@IdTypeCotisationArticle;" & Environment.NewLine & Environment.NewLine &
               "     IF (@MODE='D')" & Environment.NewLine &
               "            DELETE FROM dbo.FAC_TYPE_COTIS_ARTICLES" & Environment.NewLine &
               "            WHERE IdTypeCotisationArticle = @IdTypeCotisationArticle;" & Environment.NewLine & Environment.NewLine &
               "END")

            ' A MaxTiers of 0 or NULL becomes 100000, so the caller always gets a bounded result.
            ' The statement before WITH must end with a semicolon, or T-SQL rejects the common
            ' table expression. TypeFacture and Departement are matched with LIKE, so callers pass
            ' patterns such as '%' for every invoice type, or a prefix followed by '%' for a
            ' department. Selected invoices belong to the year and contribution type, are billed
            ' and are not cancelled. Among them, 'F' invoices are kept only with no payment. 'P'
            ' debits are all kept when TestTitre is 0. Otherwise HasTitre chooses debits with or
            ' without a title number. Invoices of any other type are never returned. Invoices that
            ' already have a history row for this edition and year are dropped. A NULL cattle
            ' category counts as 'HCP'. Because ORDER BY NumeroTiers applies before TOP, the cap
            ' keeps the lowest third-party numbers. One row is returned per invoice, so a
            ' contribution complement shared by several invoices appears more than once.
            EnqueueWithInfo(
               "ALTER PROCEDURE dbo.sp_cherche_edit_masse_cotisation" & Environment.NewLine &
               "       @idEdit int," & Environment.NewLine &
               "       @CdAnnee Char(2)," & Environment.NewLine &
               "       @Departement varchar(3)," & Environment.NewLine &
               "       @AdhCPL bit," & Environment.NewLine &
               "       @AdhCPV bit," & Environment.NewLine &
               "       @AdhHCP bit," & Environment.NewLine &
               "       @AdhCPLV bit," & Environment.NewLine &
               "       @CdTypeCotisation int," & Environment.NewLine &
               "       @MaxTiers int," & Environment.NewLine &
               "       @TypeFacture varchar(1)," & Environment.NewLine &
               "       @TestTitre bit," & Environment.NewLine &
               "       @HasTitre bit" & Environment.NewLine &
               "AS" & Environment.NewLine &
               "BEGIN" & Environment.NewLine & Environment.NewLine &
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
               "                (f.TypeFacture LIKE @TypeFacture)" & Environment.NewLine &
               "                 AND" & Environment.NewLine &
               "                (" & Environment.NewLine &
               "                 ((f.TypeFacture='F') AND (f.NbPaiements=0)) -- Une facture doit n'avoir aucun paiement" & Environment.NewLine &
               "                  OR" & Environment.NewLine &
               "                 ((f.TypeFacture='P') AND (@TestTitre=0)) -- Un prélèvement sans test de n° de titre" & Environment.NewLine &
               "                  OR" & Environment.NewLine &
               "                 ((f.TypeFacture='P') AND (@TestTitre=1) AND (@HasTitre=1) AND (f.CdMuseTitre IS NOT NULL)) -- Un prélèvement avec un n° de titre" & Environment.NewLine &
               "                  OR" & Environment.NewLine &
               "                 ((f.TypeFacture='P') AND (@TestTitre=1) AND (@HasTitre=0) AND (f.CdMuseTitre IS NULL)) -- Un prélèvement sans un n° de titre" & Environment.NewLine &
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
