Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Upgrade step that moves the schema from version 10 to version 11. Each statement is queued
    ''' in FillSqlCommands in the order it has to run.
    ''' </summary>
    Friend NotInheritable Class Version0010To0011Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' The constructor hands the base class a data worker from
        ''' InterServicesDataWorker.NewInstance(), a new InterServicesDataChecker and the version
        ''' pair. It queues no SQL itself, because every statement for this step is added in
        ''' FillSqlCommands. A maintainer who adds another upgrade step can copy this constructor,
        ''' changing only the two version numbers and the queued statements.
        ''' </summary>
        Public Sub New()
            ' The 10 and 11 passed here match the version pair in the class name, and should
            ' change together with it.
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(), 10, 11)
            ' Nothing more to do
        End Sub

        ''' <summary>
        ''' Order matters throughout this method. The view V_TIERS_DernierePeriode is created before
        ''' sp_cherche_edit_masse_cotisation is altered, because that procedure joins it.
        ''' SousTypeCotisation is added and filled before Action_FAC_TYPE_COTISATION and the new
        ''' sp_get_FAC_TYPE_COTISATION refer to it. sp_rename runs before the CREATE so that the
        ''' name sp_get_FAC_TYPE_COTISATION is free again.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            'cf. Réunion 'SIC COTISATION IPG' 18/11/2021

            ' Vue des tiers pour obtenir leur informations pour la dernière période
            EnqueueWithInfo("CREATE VIEW dbo.V_TIERS_DernierePeriode" & Environment.NewLine &
                        "WITH SCHEMABINDING" & Environment.NewLine &
                        "AS" + Environment.NewLine +
                        "  SELECT t.TypeTiers," + Environment.NewLine +
                        "         t.PaysTiers," + Environment.NewLine +
                        "         t.NumTiers," + Environment.NewLine +
                        "         t.DtDebutActivite," + Environment.NewLine +
                        "         t.DtFinActivite," + Environment.NewLine +
                        "         t.Civilite," + Environment.NewLine +
                        "         t.Nom," + Environment.NewLine +
                        "         t.Adresse," + Environment.NewLine +
                        "         t.Adresse2," + Environment.NewLine +
                        "         t.CPostal," + Environment.NewLine +
                        "         t.Commune," + Environment.NewLine +
                        "         t.Tel1," + Environment.NewLine +
                        "         t.Tel2," + Environment.NewLine +
                        "         t.Fax," + Environment.NewLine +
                        "         t.Detenteur," + Environment.NewLine +
                        "         t.CdBdChab67," + Environment.NewLine +
                        "         t.NumCompta," + Environment.NewLine +
                        "         t.NumSiren," + Environment.NewLine +
                        "         t.CategorieCheptelBovin" + Environment.NewLine +
                        "  FROM ((SELECT PaysTiers," + Environment.NewLine +
                        "                NumTiers," + Environment.NewLine +
                        "                TypeTiers," + Environment.NewLine +
                        "                Max(DtDebutActivite) AS MaxDeDtDebutActivite" + Environment.NewLine +
                        "         FROM dbo.TIERS" + Environment.NewLine +
                        "         GROUP BY PaysTiers, NumTiers, TypeTiers" + Environment.NewLine +
                        "        ) AS MaxTiers" + Environment.NewLine +
                        "  INNER JOIN dbo.TIERS t" + Environment.NewLine +
                        "  ON (t.PaysTiers = MaxTiers.PaysTiers) AND (t.NumTiers = MaxTiers.NumTiers) AND (t.TypeTiers = MaxTiers.TypeTiers) AND (t.DtDebutActivite = MaxTiers.MaxDeDtDebutActivite));")

            ' Modification de la procédure de recherche des factures pour validation d'un paiement
            ' Ajout d'un filtre sur le type de cotisation choisie
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_CotisationForValidation" + Environment.NewLine +
                        "       @CdTypeCotisation int" + Environment.NewLine +
                        "AS" + Environment.NewLine +
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "     WITH" & Environment.NewLine &
                        "     tmpListeCot /* Recherche des cotisations selon les critères définis */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT DISTINCT c.IdFacture" & Environment.NewLine &
                        "         FROM dbo.V_FAC_FACTURE_COTISATION c" & Environment.NewLine &
                        "         LEFT JOIN dbo.FAC_PAIEMENT p" & Environment.NewLine &
                        "         ON c.IdFacture = p.CdFacture" & Environment.NewLine &
                        "         WHERE (" & Environment.NewLine &
                        "                (c.CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
                        "                AND" & Environment.NewLine &
                        "                (c.Annule=0)" & Environment.NewLine &
                        "                AND" & Environment.NewLine &
                        "                (c.DtMiseEnFact Is Not Null)" & Environment.NewLine &
                        "                AND" & Environment.NewLine &
                        "                (c.CdDemandeFact Is Null)" & Environment.NewLine &
                        "                AND" & Environment.NewLine &
                        "                (c.DtTitre Is Null)" & Environment.NewLine &
                        "                AND (" & Environment.NewLine &
                        "                     (p.IdPaiement Is Null)" & Environment.NewLine &
                        "                     OR (" & Environment.NewLine &
                        "                         (p.IdPaiement Is Not Null)" & Environment.NewLine &
                        "                         AND" & Environment.NewLine &
                        "                         (p.DtValidation Is Not Null)" & Environment.NewLine &
                        "                         AND" & Environment.NewLine &
                        "                         (p.CdBordereau Is Null)" & Environment.NewLine &
                        "                        )" & Environment.NewLine &
                        "                     )" & Environment.NewLine &
                        "                )" & Environment.NewLine &
                        "        )" & Environment.NewLine &
                        Environment.NewLine &
                        "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                        "     SELECT f.*" & Environment.NewLine &
                        "     FROM dbo.FAC_FACTURE f" & Environment.NewLine &
                        "     INNER JOIN tmpListeCot l" & Environment.NewLine &
                        "     ON (l.IdFacture = f.IdFacture)" & Environment.NewLine &
                        "     ORDER BY f.NumOrdre ASC;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")

            ' Index sur FAC_FACTURE pour les filtres de la recherche des factures
            EnqueueCreateIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx9", "DtMiseEnFact", "PRIMARY")
            ' sp_cherche_edit_masse_cotisation filters FAC_FACTURE directly on DtMiseEnFact and
            ' Annule. The invoice search for payment validation also filters on DtMiseEnFact,
            ' DtTitre and Annule.
            EnqueueCreateIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx10", "DtTitre", "PRIMARY")
            ' Each of these indexes covers a single column; none combines two filters.
            EnqueueCreateIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx11", "Annule", "PRIMARY")

            ' Modifications pour la récupération des paiements/complcotisations pour un bordereau.
            ' Réalisation d'un tri selon le numéro d'ordre de la facture
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_PAIEMENT_Bordereau" + Environment.NewLine +
                        "       @CdBordereau int" + Environment.NewLine +
                        "AS" + Environment.NewLine +
                        "BEGIN" + Environment.NewLine +
                        "     SELECT p.*" + Environment.NewLine +
                        "     FROM dbo.FAC_PAIEMENT p" + Environment.NewLine +
                        "     INNER JOIN dbo.FAC_FACTURE f" + Environment.NewLine +
                        "     ON p.CdFacture = f.IdFacture" + Environment.NewLine +
                        "     WHERE p.CdBordereau=@CdBordereau" + Environment.NewLine +
                        "     ORDER BY f.NumOrdre ASC" +
                        Environment.NewLine +
                        "END")
            ' This is a CREATE, not an ALTER, so the procedure must not exist yet when this step
            ' runs. It returns one FAC_COMPL_COTISATION row per payment on the slip, so a
            ' cotisation paid several times on the same slip comes back several times. It sorts on
            ' NumOrdre as sp_getcol_FAC_PAIEMENT_Bordereau does. Its rows line up with that
            ' procedure's rows only when every invoice on the slip has a matching
            ' CdComplCotisation. Rows with equal NumOrdre come in no set order.
            EnqueueWithInfo("CREATE PROCEDURE dbo.[sp_getcol_FAC_COMPL_COTISATION_Bordereau]" + Environment.NewLine +
                        "       @CdBordereau int" + Environment.NewLine +
                        "AS" + Environment.NewLine +
                        "BEGIN" + Environment.NewLine +
                        "     SELECT c.*" + Environment.NewLine +
                        "     FROM dbo.FAC_PAIEMENT p" + Environment.NewLine +
                        "     INNER JOIN dbo.FAC_FACTURE f" + Environment.NewLine +
                        "     ON p.CdFacture = f.IdFacture" + Environment.NewLine +
                        "     INNER JOIN dbo.FAC_COMPL_COTISATION c" + Environment.NewLine +
                        "     ON f.CdComplCotisation = c.IdComplCotisation" + Environment.NewLine +
                        "     WHERE p.CdBordereau=@CdBordereau" + Environment.NewLine +
                        "     ORDER BY f.NumOrdre ASC" +
                        Environment.NewLine +
                        "END")

            ' Suppression de la vue FAC_BORDEREAU, car ajout d'une colonne qui altère la vue.
            EnqueueDropView("dbo.V_FAC_BORDEREAU", True)

            ' Ajout d'une colonne pour gérer le type de cotisation associé au bodereau
            ' Dans une perspective d'avoir plusieurs type de cotisation dans les bordereau
            Enqueue("ALTER TABLE [dbo].[FAC_BORDEREAU] ADD [CdTypeCotisation] int NULL")

            ' Mise à jour des valeurs pour le type de cotisation associé aux bordereaux suivant
            ' Le type de cotisation et sa campagne
            EnqueueWithInfo("UPDATE b" + Environment.NewLine +
                        "SET b.CdTypeCotisation=res.IdTypeCotisation" + Environment.NewLine +
                        "FROM dbo.FAC_BORDEREAU b" + Environment.NewLine +
                        "INNER JOIN (SELECT ty.IdTypeCotisation, bo.IdBordereau" + Environment.NewLine +
                        "            FROM dbo.FAC_BORDEREAU bo" + Environment.NewLine +
                        "            INNER JOIN dbo.FAC_TYPE_COTISATION ty" + Environment.NewLine +
                        "            ON (bo.CdPrestation = ty.CdPrestation) AND (bo.CdOrganisme = ty.CdOrganisme) AND (bo.Annee = ty.CdCampagne)" + Environment.NewLine +
                        "           ) AS res" + Environment.NewLine +
                        "ON res.IdBordereau=b.IdBordereau;")

            ' La colonne est rendue obligatoire (not null)
            Enqueue("ALTER TABLE [dbo].[FAC_BORDEREAU] ALTER COLUMN [CdTypeCotisation] int NOT NULL")

            ' Suppression de la clés étrangère et de l'index sur la colonne CdPrestation
            EnqueueDropForeignKey("dbo.FAC_BORDEREAU", "FAC_BORDEREAU_fk2")
            ' FAC_BORDEREAU_fk2 and FAC_BORDEREAU_idx2 sit on CdPrestation, so both are removed
            ' before that column is dropped further down. SQL Server refuses to drop a column that
            ' an index or a foreign key still uses. Their names are reused at once for the new
            ' column.
            EnqueueDropIndex("dbo.FAC_BORDEREAU", "FAC_BORDEREAU_idx2", True)

            ' Création de l'idx, et de la clé étrangère pour la table mise à jour
            EnqueueCreateIndex("dbo.FAC_BORDEREAU", "FAC_BORDEREAU_idx2", "CdTypeCotisation", "PRIMARY")
            ' This foreign key is added only after CdTypeCotisation is filled and made NOT NULL.
            ' Every value already in the column came from FAC_TYPE_COTISATION through the join in
            ' the UPDATE, so the key can be created over the existing rows. From then on, a type
            ' row still used by a slip cannot be deleted.
            EnqueueCreateForeignKey("dbo.FAC_BORDEREAU", "FAC_BORDEREAU_fk2", "CdTypeCotisation", "dbo.FAC_TYPE_COTISATION", "IdTypeCotisation", "NO ACTION", "NO ACTION")

            ' Suppression de la colonne CdPrestation
            EnqueueDropColumn("dbo", "FAC_BORDEREAU", "CdPrestation", False)

            ' Modification des procédures en lien avec FAC_BORDEREAU
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_BORDEREAU" + Environment.NewLine +
                        "       @MODE char(1)," + Environment.NewLine +
                        "       @IdBordereau int OUTPUT," + Environment.NewLine +
                        "       @Annee char(2)," + Environment.NewLine +
                        "       @TypeBordereau char(1)," + Environment.NewLine +
                        "       @NumOrdre smallint," + Environment.NewLine +
                        "       @DtEmission datetime," + Environment.NewLine +
                        "       @DtValidation datetime," + Environment.NewLine +
                        "       @CdOrganisme char(5)," + Environment.NewLine +
                        "       @CdTypeCotisation int" + Environment.NewLine +
                        "AS" + Environment.NewLine +
                        "BEGIN" & Environment.NewLine &
                        "     IF (@MODE='I')" & Environment.NewLine &
                        "            BEGIN" & Environment.NewLine &
                        "            INSERT INTO dbo.FAC_BORDEREAU" & Environment.NewLine &
                        "                   (Annee," & Environment.NewLine &
                        "                    NumOrdre," & Environment.NewLine &
                        "                    TypeBordereau," & Environment.NewLine &
                        "                    DtEmission," & Environment.NewLine &
                        "                    DtValidation," & Environment.NewLine &
                        "                    CdOrganisme," & Environment.NewLine &
                        "                    CdTypeCotisation)" & Environment.NewLine &
                        "            VALUES" & Environment.NewLine &
                        "                   (@Annee," & Environment.NewLine &
                        "                    @NumOrdre," & Environment.NewLine &
                        "                    @TypeBordereau," & Environment.NewLine &
                        "                    @DtEmission," & Environment.NewLine &
                        "                    @DtValidation," & Environment.NewLine &
                        "                    @CdOrganisme," & Environment.NewLine &
                        "                    @CdTypeCotisation);" & Environment.NewLine &
                        "            SET @IdBordereau = SCOPE_IDENTITY();" & Environment.NewLine &
                        "            END" & Environment.NewLine &
                        Environment.NewLine &
                        "     IF (@MODE='U')" & Environment.NewLine &
                        "            UPDATE dbo.FAC_BORDEREAU" & Environment.NewLine &
                        "            SET Annee=@Annee," & Environment.NewLine &
                        "                NumOrdre=@NumOrdre," & Environment.NewLine &
                        "                TypeBordereau=@TypeBordereau," & Environment.NewLine &
                        "                DtEmission=@DtEmission," & Environment.NewLine &
                        "                DtValidation=@DtValidation," & Environment.NewLine &
                        "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                        "                CdTypeCotisation=@CdTypeCotisation" & Environment.NewLine &
                        "            WHERE IdBordereau=@IdBordereau;" & Environment.NewLine &
                        Environment.NewLine &
                        "     IF (@MODE='D')" & Environment.NewLine &
                        "            DELETE FROM dbo.FAC_BORDEREAU" & Environment.NewLine &
                        "            WHERE IdBordereau = @IdBordereau;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")

            ' Ajout de l'identifiant de CdTypeCotisation
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BORDEREAU" & Environment.NewLine &
                        "WITH SCHEMABINDING" & Environment.NewLine &
                        "AS" + Environment.NewLine +
                        "  SELECT b.IdBordereau," + Environment.NewLine +
                        "         b.Annee," + Environment.NewLine +
                        "         b.NumOrdre," + Environment.NewLine +
                        "         b.CdOrganisme," + Environment.NewLine +
                        "         b.TypeBordereau," + Environment.NewLine +
                        "         RefFATYPA.LibRef AS LibTypeBordereau," + Environment.NewLine +
                        "         b.DtEmission," + Environment.NewLine +
                        "         b.DtValidation," + Environment.NewLine +
                        "         ty.IdTypeCotisation," + Environment.NewLine +
                        "         ty.Libelle," + Environment.NewLine +
                        "         Sum(pa.MontantPaye) AS MontantTotal," + Environment.NewLine +
                        "         Count(pa.IDPaiement) AS NbPaiements" + Environment.NewLine +
                        "FROM ((dbo.FAC_BORDEREAU b" + Environment.NewLine +
                        "INNER JOIN dbo.FAC_TYPE_COTISATION ty ON b.CdTypeCotisation = ty.IdTypeCotisation)" + Environment.NewLine +
                        "INNER JOIN dbo.FAC_PAIEMENT pa ON b.IdBordereau = pa.CdBordereau)" + Environment.NewLine +
                        "INNER JOIN (SELECT ValRef, LibRef FROM dbo.REF_DIVERS WHERE CodeRef='FATYPA') AS RefFATYPA ON b.TypeBordereau = RefFATYPA.ValRef" + Environment.NewLine +
                        "GROUP BY b.IdBordereau," + Environment.NewLine +
                        "         b.Annee," + Environment.NewLine +
                        "         b.NumOrdre," + Environment.NewLine +
                        "         b.CdOrganisme," + Environment.NewLine +
                        "         b.TypeBordereau," + Environment.NewLine +
                        "         RefFATYPA.LibRef," + Environment.NewLine +
                        "         b.DtEmission," + Environment.NewLine +
                        "         b.DtValidation," + Environment.NewLine +
                        "         ty.IdTypeCotisation," + Environment.NewLine +
                        "         ty.Libelle;")

            ' Modification de get_used_FAC_PRESTATIONS
            ' Suppression du controle sur FAC_BORDEREAU + FAC_BORDEREAU_ANCIEN
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getUsed_FAC_PRESTATIONS" + Environment.NewLine +
                        "       @CdPrestation int" + Environment.NewLine +
                        "AS" + Environment.NewLine +
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "  DECLARE @Nb AS int;" & Environment.NewLine &
                        Environment.NewLine &
                        "  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine &
                        "           FROM dbo.FAC_FACTURE" & Environment.NewLine &
                        "           WHERE CdPrestation=@CdPrestation);" + Environment.NewLine +
                        Environment.NewLine &
                        "  SET @Nb=@Nb + (SELECT COUNT(*)" & Environment.NewLine &
                        "           FROM dbo.FAC_CDE_COMMANDE" & Environment.NewLine &
                        "           WHERE CdPrestation=@CdPrestation);" + Environment.NewLine +
                        Environment.NewLine &
                        "  SET @Nb=@Nb + (SELECT COUNT(*)" & Environment.NewLine &
                        "           FROM dbo.FAC_RATT_COMPTES" & Environment.NewLine &
                        "           WHERE CdPrestation=@CdPrestation);" + Environment.NewLine +
                        Environment.NewLine &
                        "  SET @Nb=@Nb + (SELECT COUNT(*)" & Environment.NewLine &
                        "           FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                        "           WHERE CdPrestation=@CdPrestation);" + Environment.NewLine +
                        Environment.NewLine &
                        "  SELECT @Nb AS NbUsed;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")

            ' Modification de get_used_FAC_TYPE_COTISATION
            ' Suppression de la véificaiton sur FAC_BORDEREAU_ANCIEN
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getUsed_FAC_TYPE_COTISATION" + Environment.NewLine +
                        "       @CdTypeCotisation int" + Environment.NewLine +
                        "AS" + Environment.NewLine +
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "  DECLARE @Nb AS int;" & Environment.NewLine &
                        Environment.NewLine &
                        "  SET @Nb=(SELECT COUNT(*)" & Environment.NewLine &
                        "           FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                        "           WHERE CdTypeCotisation=@CdTypeCotisation);" + Environment.NewLine +
                        Environment.NewLine &
                        "  SET @Nb=@Nb + (SELECT COUNT(*)" & Environment.NewLine &
                        "           FROM dbo.FAC_BORDEREAU" & Environment.NewLine &
                        "           WHERE CdTypeCotisation=@CdTypeCotisation);" + Environment.NewLine +
                        Environment.NewLine &
                        "  SELECT @Nb AS NbUsed;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")

            ' Modification d'une procédure de recherche des paiements validés pour un bordereau
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_PAIEMENT_ValideForBordereau" + Environment.NewLine +
                        "       @CdTypeValidation char(1)," + Environment.NewLine +
                        "       @CdTypeCotisation int" + Environment.NewLine +
                        "AS" + Environment.NewLine +
                        "BEGIN" & Environment.NewLine &
                        "     SELECT p.*" & Environment.NewLine &
                        "     FROM dbo.FAC_PAIEMENT p" & Environment.NewLine &
                        "     INNER JOIN dbo.FAC_FACTURE f" & Environment.NewLine &
                        "     ON p.CdFacture = f.IdFacture" & Environment.NewLine &
                        "     INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                        "     ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
                        "     WHERE ((p.CdTypeValidation=@CdTypeValidation)" & Environment.NewLine &
                        "        AND (c.CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
                        "        AND (p.CdBordereau is NULL))" & Environment.NewLine &
                        "END")

            ' Modification de la procédures sp_cherche_edit_masse_cotisation
            '  => Ajout d'un filtre sur la dernière période ajoutée des tiers
            '  => Ajout d'un filtre sur le type de cotisation du compl_cotisation
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_cherche_edit_masse_cotisation" + Environment.NewLine +
                        "       @idEdit int," + Environment.NewLine +
                        "       @CdAnnee Char(2)," + Environment.NewLine +
                        "       @AdhCPL bit," + Environment.NewLine +
                        "       @AdhCPV bit," + Environment.NewLine +
                        "       @AdhHCP bit," + Environment.NewLine +
                        "       @AdhCPLV bit," + Environment.NewLine +
                        "       @CdTypeCotisation int," + Environment.NewLine +
                        "       @MaxTiers int" + Environment.NewLine +
                        "AS" + Environment.NewLine +
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "     IF ((@MaxTiers=0) OR (@MaxTiers is Null)) SELECT @MaxTiers=100000;" & Environment.NewLine &
                        Environment.NewLine &
                        "     WITH" & Environment.NewLine &
                        "     tmp_Facture /* Table temporaire des factures pour lesquelle l'édition de masse doit être vérifiée */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT f.IdFacture," & Environment.NewLine &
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
                        "            c.*" & Environment.NewLine &
                        "     FROM tmp_FiltreCategorie" & Environment.NewLine &
                        "     INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                        "     ON c.IdComplCotisation = tmp_FiltreCategorie.IdComplCotisation" & Environment.NewLine &
                        "     ORDER BY CpTiers, NumTiers;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")

            ' Ajout des références pour les Cotisations
            '       IPG - Forfaitaire - GDS
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSSTY','IPG','Cotisation IPG');")
            ' ValRef values must fit in FAC_TYPE_COTISATION.SousTypeCotisation, which is
            ' varchar(4); 'FORF' uses all four characters.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSSTY','FORF','Cotisation Forfaitaire');")
            ' These three codes are the only values the UPDATEs below write into
            ' SousTypeCotisation. The codes here and there must stay identical.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSSTY','GDS','Cotisation GDS');")

            ' Ajout d'une colonne pour gérer les nouvelles sélections selon les information saisie dans le masque
            Enqueue("ALTER TABLE [dbo].[FAC_TYPE_COTISATION] ADD [SousTypeCotisation] varchar(4) NULL")

            ' Mise à jour de la nouvelle colonne by déchiffrement du libellé
            Enqueue("UPDATE dbo.FAC_TYPE_COTISATION SET SousTypeCotisation='IPG' WHERE Libelle LIKE '%IPG%';")
            ' The three UPDATEs run in this order, and a later match overwrites an earlier one. A
            ' label holding both 'IPG' and 'Forfaitaire' ends as FORF. Any label holding 'GDS'
            ' ends as GDS.
            Enqueue("UPDATE dbo.FAC_TYPE_COTISATION SET SousTypeCotisation='FORF' WHERE Libelle LIKE '%Forfaitaire%';")
            ' Every FAC_TYPE_COTISATION label has to match at least one of the three patterns. A
            ' row left NULL makes the NOT NULL change that follows fail. Whether LIKE here is case
            ' sensitive depends on the collation of Libelle.
            Enqueue("UPDATE dbo.FAC_TYPE_COTISATION SET SousTypeCotisation='GDS' WHERE Libelle LIKE '%GDS%';")

            ' Et on rend la colonne non null
            Enqueue("ALTER TABLE [dbo].[FAC_TYPE_COTISATION] ALTER COLUMN [SousTypeCotisation] varchar(4) NOT NULL")

            ' Recréation de l'index sur la table (car sous-type cotisation ajouté)
            EnqueueDropIndex("dbo.FAC_TYPE_COTISATION", "FAC_TYPE_COTISATION_uq", True)
            ' The index is rebuilt under the same name it had before the drop on the line above,
            ' so the drop must run first. It is created only after SousTypeCotisation has been
            ' filled and made NOT NULL. The whole column list is passed as one bracketed,
            ' comma-separated string, where the other calls here give a single column. Its five
            ' columns are the same five that the new sp_get_FAC_TYPE_COTISATION compares. For
            ' example, two rows sharing campaign, species, organisme and department, one with
            ' 'IPG' and one with 'GDS', now differ in this key.
            EnqueueCreateIndex("dbo.FAC_TYPE_COTISATION", "FAC_TYPE_COTISATION_uq", "[CdCampagne], [Espece], [CdOrganisme], [SousTypeCotisation], [DepartementSelection]", "PRIMARY")

            ' Mise à jour des procédures associées à la table FAC_TYPE_COTISATION
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TYPE_COTISATION" + Environment.NewLine +
                        "       @MODE char(1)," + Environment.NewLine +
                        "       @IdTypeCotisation int OUTPUT," + Environment.NewLine +
                        "       @CdCampagne char(2)," + Environment.NewLine +
                        "       @Espece char(2)," + Environment.NewLine +
                        "       @CdOrganisme char(5)," + Environment.NewLine +
                        "       @CdPrestation int," + Environment.NewLine +
                        "       @TauxMinRemiseNotifElectronique int," + Environment.NewLine +
                        "       @AvecRemiseNotifElectronique bit," + Environment.NewLine +
                        "       @MinNbBovins int," + Environment.NewLine +
                        "       @MaxNbBovins int," + Environment.NewLine +
                        "       @Libelle varchar(100)," + Environment.NewLine +
                        "       @ModeSelection varchar(4)," + Environment.NewLine +
                        "       @DepartementSelection varchar(2)," + Environment.NewLine +
                        "       @SousTypeCotisation varchar(4)" + Environment.NewLine +
                        "AS" + Environment.NewLine +
                        "BEGIN" + Environment.NewLine +
                        "     IF (@MODE='I')" + Environment.NewLine +
                        "            BEGIN" + Environment.NewLine +
                        "            INSERT INTO dbo.FAC_TYPE_COTISATION" + Environment.NewLine +
                        "                   (CdCampagne," + Environment.NewLine +
                        "                    Espece," + Environment.NewLine +
                        "                    CdOrganisme," + Environment.NewLine +
                        "                    CdPrestation," + Environment.NewLine +
                        "                    TauxMinRemiseNotifElectronique," + Environment.NewLine +
                        "                    AvecRemiseNotifElectronique," + Environment.NewLine +
                        "                    MinNbBovins," + Environment.NewLine +
                        "                    MaxNbBovins," + Environment.NewLine +
                        "                    Libelle," + Environment.NewLine +
                        "                    ModeSelection," + Environment.NewLine +
                        "                    DepartementSelection," + Environment.NewLine +
                        "                    SousTypeCotisation)" + Environment.NewLine +
                        "            VALUES" + Environment.NewLine +
                        "                   (@CdCampagne," + Environment.NewLine +
                        "                    @Espece," + Environment.NewLine +
                        "                    @CdOrganisme," + Environment.NewLine +
                        "                    @CdPrestation," + Environment.NewLine +
                        "                    @TauxMinRemiseNotifElectronique," + Environment.NewLine +
                        "                    @AvecRemiseNotifElectronique," + Environment.NewLine +
                        "                    @MinNbBovins," + Environment.NewLine +
                        "                    @MaxNbBovins," + Environment.NewLine +
                        "                    @Libelle," + Environment.NewLine +
                        "                    @ModeSelection," + Environment.NewLine +
                        "                    @DepartementSelection," + Environment.NewLine +
                        "                    @SousTypeCotisation)" + Environment.NewLine +
                        "            SET @IdTypeCotisation = SCOPE_IDENTITY();" + Environment.NewLine +
                        "            END" + Environment.NewLine +
                        "" + Environment.NewLine +
                        "     IF (@MODE='U')" + Environment.NewLine +
                        "            UPDATE dbo.FAC_TYPE_COTISATION" + Environment.NewLine +
                        "            SET CdCampagne=@CdCampagne," + Environment.NewLine +
                        "                Espece=@Espece," + Environment.NewLine +
                        "                CdOrganisme=@CdOrganisme," + Environment.NewLine +
                        "                CdPrestation=@CdPrestation," + Environment.NewLine +
                        "                TauxMinRemiseNotifElectronique=@TauxMinRemiseNotifElectronique," + Environment.NewLine +
                        "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," + Environment.NewLine +
                        "                MinNbBovins=@MinNbBovins," + Environment.NewLine +
                        "                MaxNbBovins=@MaxNbBovins," + Environment.NewLine +
                        "                Libelle=@Libelle," + Environment.NewLine +
                        "                ModeSelection=@ModeSelection," + Environment.NewLine +
                        "                DepartementSelection=@DepartementSelection," + Environment.NewLine +
                        "                SousTypeCotisation=@SousTypeCotisation" + Environment.NewLine +
                        "            WHERE IdTypeCotisation=@IdTypeCotisation;" + Environment.NewLine +
                        "" + Environment.NewLine +
                        "     IF (@MODE='D')" + Environment.NewLine +
                        "            DELETE FROM dbo.FAC_TYPE_COTISATION" + Environment.NewLine +
                        "            WHERE IdTypeCotisation = @IdTypeCotisation;" + Environment.NewLine +
                        "" + Environment.NewLine +
                        "END")

            ' D'abord, renommer sp_get_FAC_TYPE_COTISATION en sp_get_FAC_TYPE_COTISATION_Id

            Enqueue("EXEC sp_rename '[dbo].[sp_get_FAC_TYPE_COTISATION]', 'sp_get_FAC_TYPE_COTISATION_Id', 'OBJECT'")

            ' Ensuite créer la procédure permettant d'identifier le type de cotisation
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_TYPE_COTISATION" + Environment.NewLine +
                        "       @CdCampagne char(2)," + Environment.NewLine +
                        "       @Espece char(2)," + Environment.NewLine +
                        "       @CdOrganisme char(5)," + Environment.NewLine +
                        "       @DepartementSelection varchar(2)," + Environment.NewLine +
                        "       @SousTypeCotisation varchar(4)" + Environment.NewLine +
                        "AS" + Environment.NewLine +
                        "BEGIN" + Environment.NewLine +
                        "     SELECT *" + Environment.NewLine +
                        "     FROM dbo.FAC_TYPE_COTISATION" + Environment.NewLine +
                        "     WHERE CdCampagne=@CdCampagne" + Environment.NewLine +
                        "       AND Espece=@Espece" + Environment.NewLine +
                        "       AND CdOrganisme=@CdOrganisme" + Environment.NewLine +
                        "       AND DepartementSelection=@DepartementSelection" + Environment.NewLine +
                        "       AND SousTypeCotisation=@SousTypeCotisation" + Environment.NewLine +
                        "" + Environment.NewLine +
                        "END")

        End Sub

    End Class
End Namespace
