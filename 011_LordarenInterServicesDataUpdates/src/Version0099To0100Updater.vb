' Two schema updaters move the database from version 99 to 100 and from 100 to 101. Each
' constructor gives the base updater a new data worker, a checker and the start and target version
' numbers. Each FillSqlCommands override then enqueues its T-SQL statements in order. In the 99 to
' 100 step, the view is altered first and the two procedures that read from it follow. The 100 to
' 101 step adds one new procedure.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

	''' <summary>
	''' Updater 0.99->0.100
	''' </summary>
	Friend NotInheritable Class Version0099To0100Updater
		Inherits BaseSqlServerUpdater

		'''	<summary>
		'''	Constructor
		'''	</summary>
		Public Sub New()
			' The pair 99 and 100 matches the 0.99->0.100 step named in the class summary, so the
			' base updater ties these commands to that version pair.
			MyBase.New(InterServicesDataWorker.NewInstance(),
					   New InterServicesDataChecker(),
					   99, 100)
		End Sub

		''' <summary>
		''' Ajoute les commandes TSQL à mettre en file d'attente.
		''' </summary>
		Protected Overrides Sub FillSqlCommands()
			' WITH SCHEMABINDING makes SQL Server require two-part dbo names and an explicit
			' column list, which is why no * appears here. A row is still to be invoiced under
			' either of two branches. Without a complementary cotisation, it must be type F or P,
			' have no DtMiseEnFact, have no invoicing request, not be cancelled and have nothing
			' paid. With one, the DtMiseEnFact test is replaced by CdMuseTitre being null. So an
			' invoice that has a cotisation and a filled DtMiseEnFact still qualifies.
			EnqueueWithInfo("ALTER VIEW dbo.V_FAC_A_FACTURER" & Environment.NewLine &
							"WITH SCHEMABINDING" & Environment.NewLine &
							"AS" & Environment.NewLine &
							"  SELECT p.IdPrestation," & Environment.NewLine &
							"         p.CodePrestation," & Environment.NewLine &
							"         p.CdOrganisme AS CdOrganismePrest," & Environment.NewLine &
							"         p.CdCategorie," & Environment.NewLine &
							"         p.LibPrestation," & Environment.NewLine &
							"         f.Annee," & Environment.NewLine &
							"         f.TypeFacture," & Environment.NewLine &
							"         f.IDFacture," & Environment.NewLine &
							"         f.CdOrganisme AS CdOrganismeFact" & Environment.NewLine &
							"  FROM dbo.FAC_PRESTATIONS p" & Environment.NewLine &
							"  INNER JOIN dbo.FAC_FACTURE f ON p.IdPrestation = f.CdPrestation" & Environment.NewLine &
							"  WHERE ((f.CdComplCotisation Is Null)" & Environment.NewLine &
							"     AND (f.TypeFacture IN ('F','P'))" & Environment.NewLine &
							"     AND (f.DtMiseEnFact Is Null)" & Environment.NewLine &
							"     AND (f.CdDemandeFact Is Null)" & Environment.NewLine &
							"     AND (f.Annule=0)" & Environment.NewLine &
							"     AND (f.TotalPaye=0))" & Environment.NewLine &
							"  OR ((f.CdComplCotisation Is Not Null)" & Environment.NewLine &
							"     AND (f.TypeFacture IN ('F','P'))" & Environment.NewLine &
							"     AND (f.CdDemandeFact Is Null)" & Environment.NewLine &
							"     AND (f.CdMuseTitre Is Null)" & Environment.NewLine &
							"     AND (f.Annule=0)" & Environment.NewLine &
							"     AND (f.TotalPaye=0))")

			' The year-end date is built as text, so @Annee '24' gives '31/12/2024'. Converting it
			' to datetime depends on the session date format reading day first. The RIGHT JOIN
			' keeps every prestation of the organisme that is valid on that date, even one with no
			' pending invoice. For such a prestation NbFactures comes back NULL, not 0. Rows are
			' ordered by category, then by prestation code.
			EnqueueWithInfo("ALTER PROCEDURE dbo.sp_ElementsAFacturerParPrestationPourAnneeOrganismeType" & Environment.NewLine &
							"       @Annee char(2)," & Environment.NewLine &
							"       @TypeFacture char(1)," & Environment.NewLine &
							"       @CdOrganisme char(5)" & Environment.NewLine &
							"AS" & Environment.NewLine &
							"BEGIN" & Environment.NewLine & Environment.NewLine &
							"     DECLARE @DtFinAnnee AS datetime;" & Environment.NewLine & Environment.NewLine &
							"     SELECT @DtFinAnnee=('31/12/20'+@Annee);" & Environment.NewLine & Environment.NewLine &
							"     SELECT p.*," & Environment.NewLine &
							"            RqNb.NbFactures," & Environment.NewLine &
							"            @TypeFacture AS TypeFact," & Environment.NewLine &
							"            @Annee AS CdAnnee" & Environment.NewLine &
							"     FROM" & Environment.NewLine &
							"         (SELECT IdPrestation," & Environment.NewLine &
							"                 Count(IDFacture) AS NbFactures" & Environment.NewLine &
							"          FROM dbo.V_FAC_A_FACTURER" & Environment.NewLine &
							"          WHERE ((Annee=@Annee)" & Environment.NewLine &
							"             AND (CdOrganismeFact=@CdOrganisme)" & Environment.NewLine &
							"             AND (TypeFacture=@TypeFacture))" & Environment.NewLine &
							"          GROUP BY IdPrestation" & Environment.NewLine &
							"         ) AS RqNb" & Environment.NewLine &
							"     RIGHT JOIN" & Environment.NewLine &
							"         (SELECT *" & Environment.NewLine &
							"          FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
							"          WHERE (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
							"            AND ((DtDebValidite<=@DtFinAnnee) AND ((DtFinValidite IS NULL) OR (DtFinValidite>=@DtFinAnnee)))" & Environment.NewLine &
							"         ) AS p" & Environment.NewLine &
							"     ON RqNb.IdPrestation = p.IdPrestation" & Environment.NewLine &
							"     ORDER BY p.CdCategorie ASC, p.CodePrestation ASC;" & Environment.NewLine & Environment.NewLine &
							"END")

			' The view serves only as a filter, joined on IdFacture, while the full invoice rows
			' come from FAC_FACTURE. These are therefore the same invoices that the previous
			' procedure counts for one prestation, year, type and organisme.
			EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_AFacturerPrestationAnnee" & Environment.NewLine &
							"       @IdPrestation int," & Environment.NewLine &
							"       @Annee char(2)," & Environment.NewLine &
							"       @TypeFacture varchar(1)," & Environment.NewLine &
							"       @CdOrganismeFact char(5)" & Environment.NewLine &
							"AS" & Environment.NewLine &
							"BEGIN" & Environment.NewLine & Environment.NewLine &
							"  SELECT f.*" & Environment.NewLine &
							"  FROM dbo.FAC_FACTURE f" & Environment.NewLine &
							"  INNER JOIN dbo.V_FAC_A_FACTURER vf" & Environment.NewLine &
							"        ON f.IdFacture = vf.IdFacture" & Environment.NewLine &
							"  WHERE ((vf.IdPrestation=@IdPrestation)" & Environment.NewLine &
							"     AND (vf.Annee=@Annee)" & Environment.NewLine &
							"     AND (vf.TypeFacture=@TypeFacture)" & Environment.NewLine &
							"     AND (vf.CdOrganismeFact=@CdOrganismeFact));" & Environment.NewLine & Environment.NewLine &
							"END")
		End Sub

	End Class

	''' <summary>
	''' Updater 0.100->0.101.
	''' </summary>
	Friend NotInheritable Class Version0100To0101Updater
		Inherits BaseSqlServerUpdater

		'''	<summary>
		'''	Constructor
		'''	</summary>
		Public Sub New()
			' The pair 100 and 101 ties these commands to the 0.100->0.101 step, so they apply to
			' a database already at version 100.
			MyBase.New(InterServicesDataWorker.NewInstance(),
					   New InterServicesDataChecker(),
					   100, 101)
		End Sub

		''' <summary>
		''' Ajoute les commandes TSQL à mettre en file d'attente.
		''' </summary>
		Protected Overrides Sub FillSqlCommands()
			' CREATE fails if the procedure already exists, so this statement relies on running
			' only once, at version 100. The inner join drops invoices that have no complementary
			' cotisation. It returns only invoices whose cotisation row matches
			' @CdComplCotisTrfAtm.
			EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_FACTURE_ComplCotisationAtm" & Environment.NewLine &
							"       @CdComplCotisTrfAtm int" & Environment.NewLine &
							"AS" & Environment.NewLine &
							"BEGIN" & Environment.NewLine &
							"     SELECT fa.*" & Environment.NewLine &
							"     FROM dbo.FAC_FACTURE fa" & Environment.NewLine &
							"     INNER JOIN dbo.FAC_COMPL_COTISATION co" & Environment.NewLine &
							"     ON fa.CdComplCotisation = co.IdComplCotisation" & Environment.NewLine &
							"     WHERE CdComplCotisTrfAtm=@CdComplCotisTrfAtm" & Environment.NewLine &
							"END")
		End Sub

	End Class

End Namespace
