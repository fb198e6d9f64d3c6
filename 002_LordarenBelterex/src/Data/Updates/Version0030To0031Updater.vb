' Moves the schema from version 30 to 31 by recreating belterex.sp_getcol_MVT_GroupeAge and
' resetting category statistics. The procedure returns one herd's belterex.MVT rows that are
' present on a processing date and fall within an age band. Once it is recreated, the queued
' statements empty both stats tables and shift the upper age limits in ref.EFF_CATEGORIE.
Option Explicit On
Option Strict On
Option Infer On

Imports GallaTor.Data.SqlServer

Namespace Global.Lordaren.Belterex.Data.Updates

	''' <summary>
	''' Met à jour la base de données LordaRen Arsoé de la version 30 à la 31.
	''' </summary>
	Friend NotInheritable Class Version0030To0031Updater
		Inherits BaseSqlServerUpdater

		Public Sub New()
			MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 30, 31)
		End Sub

		Protected Overrides Sub FillSqlCommands()
			EnqueueDropProcedure("belterex.sp_getcol_MVT_GroupeAge", True)
			' Birth dates are bounded inclusively: a processing date D with AgeMin 6 and AgeMax 12
			' keeps births from D minus 12 months plus one day through D minus 6 months. A
			' @TypeProd of 0 turns off the production filter. An @EstVache of 0 keeps animals with
			' no first calving by D, and 1 keeps those that calved on or before D.
			EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_MVT_GroupeAge" & Environment.NewLine &
							"       @CpCheptel CHAR(2)," & Environment.NewLine &
							"       @Cheptel CHAR(8)," & Environment.NewLine &
							"       @DtTraitement DATETIME," & Environment.NewLine &
							"       @TypeProd TINYINT," & Environment.NewLine &
							"       @Sexe CHAR(1)," & Environment.NewLine &
							"       @EstVache BIT," & Environment.NewLine &
							"       @AgeMin INT," & Environment.NewLine &
							"       @AgeMax INT" & Environment.NewLine &
							"AS" & Environment.NewLine &
							"BEGIN" & Environment.NewLine &
							Environment.NewLine &
							"  DECLARE @DtNaisMin DATETIME;" & Environment.NewLine &
							"  DECLARE @DtNaisMax DATETIME;" & Environment.NewLine &
							Environment.NewLine &
							"  SET @DtNaisMin=DATEADD(d, 1, DATEADD(m,@AgeMax*-1,@DtTraitement));" & Environment.NewLine &
							"  SET @DtNaisMax=DATEADD(m,@AgeMin*-1,@DtTraitement);" & Environment.NewLine &
							Environment.NewLine &
							"  SELECT mv.*" & Environment.NewLine &
							"  FROM belterex.MVT mv INNER JOIN ref.V_RACE ra ON mv.Race = ra.CORABO" & Environment.NewLine &
							"  WHERE (mv.TDentree<=@DtTraitement) AND (mv.TDsortie IS NULL OR mv.TDsortie>@DtTraitement)" & Environment.NewLine &
							"    AND ((ra.TypeProduction=@TypeProd) OR (@TypeProd=0))" & Environment.NewLine &
							"    AND (mv.Sexe LIKE @Sexe)" & Environment.NewLine &
							"    AND (mv.TDNais BETWEEN @DtNaisMin AND @DtNaisMax)" & Environment.NewLine &
							"    AND (" & Environment.NewLine &
							"         (((mv.DtPremVelage IS NULL) OR (mv.DtPremVelage>@DtTraitement)) AND (@EstVache=0))" & Environment.NewLine &
							"          OR" & Environment.NewLine &
							"         ((mv.DtPremVelage<=@DtTraitement) AND (@EstVache=1))" & Environment.NewLine &
							"        )" & Environment.NewLine &
							"    AND ((mv.CpCheptel=@CpCheptel) AND (mv.Cheptel=@Cheptel));" & Environment.NewLine &
							Environment.NewLine &
							"END")

			' Clears the detail rows before the summary table, so both are empty before the
			' category limits change.
			Enqueue("DELETE FROM stats.EFF_PAR_CATEGORIE_DETAIL;")
			Enqueue("DELETE FROM stats.EFF_PAR_CATEGORIE;")
			' Rows at 9999 are skipped here and rewritten only on the next line. If the two
			' statements ran in the other order, those rows would become 999 and then 1000. A
			' limit of 12 becomes 13.
			Enqueue("UPDATE ref.EFF_CATEGORIE SET LimiteAgeFin=(LimiteAgeFin+1) WHERE LimiteAgeFin<>9999;")
			Enqueue("UPDATE ref.EFF_CATEGORIE SET LimiteAgeFin=999 WHERE LimiteAgeFin=9999;")
		End Sub

	End Class

End Namespace
