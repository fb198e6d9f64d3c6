Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Moves the billing schema from version 9 to version 10. All of the work is the SQL queued in
    ''' FillSqlCommands.
    ''' </summary>
    Friend NotInheritable Class Version0009To0010Updater
        Inherits BaseSqlServerUpdater

#Region "Constructors"

        ''' <summary>
        ''' Each updater gets its own worker from InterServicesDataWorker.NewInstance() and a new
        ''' InterServicesDataChecker, both handed straight to BaseSqlServerUpdater with nothing kept
        ''' in this class. The version pair must match what FillSqlCommands expects to find. ALTER
        ''' VIEW fails unless V_FAC_FACTURE_COTISATION already exists, and each CREATE PROCEDURE
        ''' fails if a procedure of that name is already there. So the queued SQL only succeeds
        ''' against a version 9 schema that lacks the three new procedures. If the versions are
        ''' changed here, the queued statements have to be checked against that schema state as
        ''' well.
        ''' </summary>
        Public Sub New()
            ' The last two arguments are the source and target schema versions, 9 and 10.
            MyBase.New(
                InterServicesDataWorker.NewInstance(),
                New InterServicesDataChecker(),
                9, 10
            )
        End Sub

#End Region

#Region "Overrides"

        ''' <summary>
        ''' The old index has to be dropped before the unique one is created under the same name.
        ''' DROP_EXISTING is OFF, so creating it over the existing index would fail.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Suppression de l'index non unique
            EnqueueDropIndex("[dbo].[FAC_CDE_COMMANDE]", "[FAC_CDE_COMMANDE_uq]", True)
            ' Création d'un nouvel index comme contrainte d'unicité
            EnqueueWithInfo("CREATE UNIQUE NONCLUSTERED INDEX [FAC_CDE_COMMANDE_uq] ON [dbo].[FAC_CDE_COMMANDE]
  ([NumCommande], [CdAnnee], [CdOrganisme])
WITH (
  PAD_INDEX = OFF,
  IGNORE_DUP_KEY = OFF,
  DROP_EXISTING = OFF,
  STATISTICS_NORECOMPUTE = OFF,
  SORT_IN_TEMPDB = OFF,
  ONLINE = OFF,
  ALLOW_ROW_LOCKS = ON,
  ALLOW_PAGE_LOCKS = ON)
ON [PRIMARY]")

            ' sp_getcol_FAC_TYPE_COTISATION_CampagneEspeceOrganisme
            EnqueueWithInfo(
"CREATE PROCEDURE dbo.sp_getcol_FAC_TYPE_COTISATION_CampagneEspeceOrganisme
       @CdCampagne char(2),
       @CdOrganisme char(5),
       @Espece char(2)
AS
BEGIN
     SELECT *
     FROM dbo.FAC_TYPE_COTISATION
     WHERE ((CdCampagne=@CdCampagne) AND (CdOrganisme=@CdOrganisme) AND (Espece=@Espece));
END")

            ' Vue V_FAC_FACTURE_COTISATION
            EnqueueWithInfo(
"ALTER VIEW dbo.V_FAC_FACTURE_COTISATION
WITH SCHEMABINDING
AS
  SELECT f.IdFacture,
         f.TypeTiers,
         f.CpTiers,
         f.NumTiers,
         f.TypeFacture,
         f.Annee,
         f.NumOrdre,
         f.Civilite,
         f.Nom,
         f.Adresse,
         f.Adresse2,
         f.CodePostal,
         f.Ville,
         f.CdOrganisme,
         f.DtCreation,
         f.UserCreation,
         f.OrigineCreation,
         f.DtMiseEnFact,
         f.CdDemandeFact,
         f.DtLimitePaiement,
         f.DtTitre,
         f.NumTitre,
         f.AnneeTitre,
         f.Annule,
         f.Statut,
         f.DtAnnulation,
         f.MotifAnnulation,
         f.UserAnnulation,
         f.Observations,
         f.SectCL,
         f.MoisCL,
         f.CdCommande,
         f.CdComplCotisation,
         f.CdPrestation,
         f.CdLotPaiements,
         f.OrdreLotPaiements,
         f.CodePrestation,
         f.CategoriePrestation,
         f.LibPrestation,
         f.LibTypeFacture,
         f.LibOrigineCreation,
         f.LibStatutLong,
         f.LibStatutCourt,
         f.LibOrganismeNomCourt,
         f.LibOrganismeNomLong,
         f.NbArticles,
         f.FactureBrutHT,
         f.FactureBrutTVA,
         f.FactureBrutTTC,
         f.FactureRemiseHT,
         f.FactureRemiseTVA,
         f.FactureRemiseTTC,
         f.FactureTotalHT,
         f.FactureTotalTVA,
         f.FactureTotalTTC,
         f.NbPaiements,
         f.DerniereDatePaiement,
         f.TotalPaye,
         f.ResteAPayer,
         c.CdTypeCotisation,
         c.Commentaire,
         c.Categorie,
         c.AdhEstElevage,
         c.DtEditLivreBovin,
         c.NbBovins,
         c.NbPages,
         c.NbMvtPapier,
         c.NbMvtElectronique,
         c.NbMvtIgnore,
         c.AvecRemise,
         c.QuantiteRemise,
         c.AvecRemiseNotifElectronique,
         c.AvecPartASDA,
         c.AvecPartGDS,
         c.AvecPartFDSEA,
         c.AvecPartEDE,
         c.AvecPartCaisseSolidarite
  FROM dbo.V_FAC_FACTURE f
  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation;")

            ' Suppression de la procédure sp_liste_cotisation
            EnqueueDropProcedure("dbo.sp_liste_cotisation", True)

            ' sp_getcol_FAC_COMPL_COTISATION
            EnqueueWithInfo(
"CREATE PROCEDURE dbo.sp_getcol_FAC_COMPL_COTISATION
       @Annee char(2),
       @CdTypeCotisation int,
       @Departement varchar(3),
       @TestMiseEnFact bit,
       @EstMiseEnFact bit,
       @TestDemandeFact bit,
       @EstDemandeFact bit,
       @TestAnnule bit,
       @EstAnnule bit,
       @TestPaye bit,
       @EstPaye bit,
       @AdhHCP bit,
       @AdhCPL bit,
       @AdhCPV bit,
       @AdhCPLV bit
AS
BEGIN

     --- IDEM dbo.sp_getcol_FAC_FACTURE_Cotisation mais renvoi un type FAC_COMPL_COTISATION


     WITH
     tmpListeCot /* Recherche des cotisations selon les critères définis */
     AS (
         SELECT IdFacture,
                NumTiers,
                Annule,
                Categorie,
                DtMiseEnFact,
                CdDemandeFact,
                CdComplCotisation,
                NumOrdre,
                ResteAPayer
         FROM dbo.V_FAC_FACTURE_COTISATION
         WHERE (
                (Annee=@Annee)
                AND
                (NumTiers like @Departement)
                AND
                (
                 ((CdTypeCotisation=@CdTypeCotisation) AND (@CdTypeCotisation>0)) /* Un type de cotisation en particulier */
                 OR
                 (@CdTypeCotisation<=0) /* Tout type de cotisation */
                )
               )
        ),
     tmpFiltreAnnule /* Recherche des cotisations si filtre sur annulation */
     AS (
         SELECT *
         FROM tmpListeCot
         WHERE ((@TestAnnule=1) AND (Annule=@EstAnnule))
               OR
               (@TestAnnule=0)
        ),
     tmpFiltreMiseEnFact /* Recherche des cotisations si filtre sur mise en facturation */
     AS (
         SELECT *
         FROM tmpFiltreAnnule
         WHERE (
                (@TestMiseEnFact=1)
                AND
                (
                 ((@EstMiseEnFact=1) AND (DtMiseEnFact is not null))
                 OR
                 ((@EstMiseEnFact=0) AND (DtMiseEnFact is null))
                )
               )
               OR
               (@TestMiseEnFact=0)
        ),
     tmpFiltreDemFact /* Recherche des cotisations si filtre sur demande de facturation */
     AS (
         SELECT *
         FROM tmpFiltreMiseEnFact
         WHERE (
                (@TestDemandeFact=1)
                AND
                (
                 ((@EstDemandeFact=1) AND (CdDemandeFact is not null))
                 OR
                 ((@EstDemandeFact=0) AND (CdDemandeFact is null))
                )
               )
               OR
               (@TestDemandeFact=0)
        ),
     tmpFiltrePaye /* Recherche des cotisations si filtre sur paiement */
     AS (
         SELECT *
         FROM tmpFiltreDemFact
         WHERE (
                (@TestPaye=1)
                AND
                (
                 ((@EstPaye=1) AND (ResteAPayer=0))
                 OR
                 ((@EstPaye=0) AND (ResteAPayer>0))
                )
               )
               OR
               (@TestPaye=0)
        ),
     tmp_FiltreCategorie /* Filtrage des catégories */
     AS (
         SELECT tmpFiltrePaye.*
         FROM tmpFiltrePaye
         WHERE (((Categorie='CPL') AND (@AdhCPL=1))
               OR
               ((Categorie='CPV') AND (@AdhCPV=1))
               OR
               ((Categorie='HCP') AND (@AdhHCP=1))
               OR
               ((Categorie='CPLV') AND (@AdhCPLV=1)))
        )

     /* Renvoi des résultats selon les critères */
     SELECT dbo.FAC_COMPL_COTISATION.*
     FROM dbo.FAC_COMPL_COTISATION
     INNER JOIN tmp_FiltreCategorie
     ON (tmp_FiltreCategorie.CdComplCotisation = dbo.FAC_COMPL_COTISATION.IdComplCotisation)
     ORDER BY tmp_FiltreCategorie.NumOrdre ASC;

END")

            ' sp_getcol_FAC_FACTURE_Cotisation
            EnqueueWithInfo(
"CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_Cotisation
       @Annee char(2),
       @CdTypeCotisation int,
       @Departement varchar(3),
       @TestMiseEnFact bit,
       @EstMiseEnFact bit,
       @TestDemandeFact bit,
       @EstDemandeFact bit,
       @TestAnnule bit,
       @EstAnnule bit,
       @TestPaye bit,
       @EstPaye bit,
       @AdhHCP bit,
       @AdhCPL bit,
       @AdhCPV bit,
       @AdhCPLV bit
AS
BEGIN

     --- IDEM dbo.sp_getcol_FAC_COMPL_COTISATION mais renvoi un type FAC_FACTURE


     WITH
     tmpListeCot /* Recherche des cotisations selon les critères définis */
     AS (
         SELECT IdFacture,
                NumTiers,
                Annule,
                Categorie,
                DtMiseEnFact,
                CdDemandeFact,
                CdComplCotisation,
                NumOrdre,
                ResteAPayer
         FROM dbo.V_FAC_FACTURE_COTISATION
         WHERE (
                (Annee=@Annee)
                AND
                (NumTiers like @Departement)
                AND
                (
                 ((CdTypeCotisation=@CdTypeCotisation) AND (@CdTypeCotisation>0)) /* Un type de cotisation en particulier */
                 OR
                 (@CdTypeCotisation<=0) /* Tout type de cotisation */
                )
               )
        ),
     tmpFiltreAnnule /* Recherche des cotisations si filtre sur annulation */
     AS (
         SELECT *
         FROM tmpListeCot
         WHERE ((@TestAnnule=1) AND (Annule=@EstAnnule))
               OR
               (@TestAnnule=0)
        ),
     tmpFiltreMiseEnFact /* Recherche des cotisations si filtre sur mise en facturation */
     AS (
         SELECT *
         FROM tmpFiltreAnnule
         WHERE (
                (@TestMiseEnFact=1)
                AND
                (
                 ((@EstMiseEnFact=1) AND (DtMiseEnFact is not null))
                 OR
                 ((@EstMiseEnFact=0) AND (DtMiseEnFact is null))
                )
               )
               OR
               (@TestMiseEnFact=0)
        ),
     tmpFiltreDemFact /* Recherche des cotisations si filtre sur demande de facturation */
     AS (
         SELECT *
         FROM tmpFiltreMiseEnFact
         WHERE (
                (@TestDemandeFact=1)
                AND
                (
                 ((@EstDemandeFact=1) AND (CdDemandeFact is not null))
                 OR
                 ((@EstDemandeFact=0) AND (CdDemandeFact is null))
                )
               )
               OR
               (@TestDemandeFact=0)
        ),
     tmpFiltrePaye /* Recherche des cotisations si filtre sur paiement */
     AS (
         SELECT *
         FROM tmpFiltreDemFact
         WHERE (
                (@TestPaye=1)
                AND
                (
                 ((@EstPaye=1) AND (ResteAPayer=0))
                 OR
                 ((@EstPaye=0) AND (ResteAPayer>0))
                )
               )
               OR
               (@TestPaye=0)
        ),
     tmp_FiltreCategorie /* Filtrage des catégories */
     AS (
         SELECT tmpFiltrePaye.*
         FROM tmpFiltrePaye
         WHERE (((Categorie='CPL') AND (@AdhCPL=1))
               OR
               ((Categorie='CPV') AND (@AdhCPV=1))
               OR
               ((Categorie='HCP') AND (@AdhHCP=1))
               OR
               ((Categorie='CPLV') AND (@AdhCPLV=1)))
        )

     /* Renvoi des résultats selon les critères */
     SELECT dbo.FAC_FACTURE.*
     FROM dbo.FAC_FACTURE
     INNER JOIN tmp_FiltreCategorie
     ON (tmp_FiltreCategorie.IdFacture = dbo.FAC_FACTURE.IdFacture)
     ORDER BY tmp_FiltreCategorie.NumOrdre ASC;

END")

        End Sub

#End Region

    End Class
End Namespace
