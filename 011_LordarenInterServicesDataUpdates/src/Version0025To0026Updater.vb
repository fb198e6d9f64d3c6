' Replaces one stored procedure in SQL Server: FillSqlCommands hands the base updater a drop of
' sp_getcol_FAC_FACTURE_AFacturerCompteAnnee and then the CREATE text of
' sp_getcol_FAC_FACTURE_AFacturerPrestationAnnee, while the constructor fixes the version pair 25
' and 26.
Option Strict On
Option Explicit On
Option Infer Off

Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

	Friend NotInheritable Class Version0025To0026Updater
		Inherits BaseSqlServerUpdater
		Public Sub New()
			MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 25, 26)
		End Sub

		Protected Overrides Sub FillSqlCommands()
			MyBase.EnqueueDropProcedure("dbo.sp_getcol_FAC_FACTURE_AFacturerCompteAnnee", True)

			' The new procedure returns whole FAC_FACTURE rows joined to V_FAC_A_FACTURER on
			' IdFacture, keeping only rows that match all three parameters; Annee is char(2), so a
			' value such as '24' is compared as two characters.
			MyBase.EnqueueWithInfo(
				"CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_AFacturerPrestationAnnee" & Environment.NewLine &
				"       @IdPrestation int," & Environment.NewLine &
				"       @Annee char(2)," & Environment.NewLine &
				"       @TypeFacture varchar(1)" & Environment.NewLine &
				"AS" & Environment.NewLine &
				"BEGIN" & Environment.NewLine &
				Environment.NewLine &
				"  SELECT dbo.FAC_FACTURE.*" & Environment.NewLine &
				"  FROM dbo.FAC_FACTURE" & Environment.NewLine &
				"  INNER JOIN dbo.V_FAC_A_FACTURER" & Environment.NewLine &
				"        ON dbo.FAC_FACTURE.IdFacture = dbo.V_FAC_A_FACTURER.IdFacture" & Environment.NewLine &
				"  WHERE ((dbo.V_FAC_A_FACTURER.IdPrestation=@IdPrestation)" & Environment.NewLine &
				"     AND (dbo.V_FAC_A_FACTURER.Annee=@Annee)" & Environment.NewLine &
				"     AND (dbo.V_FAC_A_FACTURER.TypeFacture=@TypeFacture));" & Environment.NewLine &
				Environment.NewLine &
				"END"
			)
		End Sub
	End Class

End Namespace
