' Replaces the belterex.sp_SPTBAF_VS_PRD stored procedure with one whose body runs
' stats.sp_ChercheNbCheptels, moving the schema from version 29 to 30.
Option Explicit On
Option Infer On
Option Strict On

Imports GallaTor.Data.SqlServer

Namespace Global.Lordaren.Belterex.Data.Updates

	''' <summary>
	''' Met à jour la base de données Belterex de LordaRen de la version 29 à la 30.
	''' </summary>
	Friend NotInheritable Class Version0029To0030Updater
		Inherits BaseSqlServerUpdater

		Public Sub New()
			' Hands the base updater the source version 29 and the target version 30.
			MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 29, 30)
		End Sub

		Protected Overrides Sub FillSqlCommands()
			' Dropping first lets the CREATE PROCEDURE below succeed even when the procedure
			' already exists.
			EnqueueDropProcedure("belterex.sp_SPTBAF_VS_PRD", True)

			EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBAF_VS_PRD" & Environment.NewLine &
							"AS" & Environment.NewLine &
							"BEGIN" & Environment.NewLine &
							Environment.NewLine &
							"  /* Mise à jour de l’évolution des cheptels */" & Environment.NewLine &
							"  EXEC stats.sp_ChercheNbCheptels;" & Environment.NewLine &
							Environment.NewLine &
							"END")

		End Sub

	End Class

End Namespace
