' Replaces a stored procedure that reads CL_OPTABO rows for one COPACH and NUCHEP pair, keeping
' only rows whose period overlaps a date range and returning them by start date.
Namespace Lordaren.Belterex.Data.Updates

	Friend NotInheritable Class Version0066To0067Updater
		Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

		Public Sub New()
			MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 66, 67)
		End Sub

		Protected Overrides Sub FillSqlCommands()
			' CREATE PROCEDURE fails when the name already exists, so the drop is queued first.
			EnqueueDropProcedure("belterex.sp_getcol_CL_OPTABO_CheptelPeriode", True)
			' A row is kept when it starts on or before @DtFin and either ends on or after
			' @DtDebut or has no end date, so a row with a NULL DAFIAD stays open-ended.
			EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CL_OPTABO_CheptelPeriode" & Environment.NewLine &
							"       @COPACH char(2)," & Environment.NewLine &
							"       @NUCHEP char(8)," & Environment.NewLine &
							"       @DtDebut datetime," & Environment.NewLine &
							"       @DtFin datetime" & Environment.NewLine &
							"AS" & Environment.NewLine &
							"BEGIN" & Environment.NewLine &
							Environment.NewLine &
							"     SELECT * FROM belterex.CL_OPTABO" & Environment.NewLine &
							"     WHERE ((COPACH=@COPACH) AND (NUCHEP=@NUCHEP)" & Environment.NewLine &
							"        AND (DADEAD<=@DtFin)" & Environment.NewLine &
							"        AND ((DAFIAD>=@DtDebut) OR (DAFIAD IS NULL))" & Environment.NewLine &
							"           )" & Environment.NewLine &
							"     ORDER BY DADEAD ASC;" & Environment.NewLine &
							Environment.NewLine &
							"END")

		End Sub

	End Class

End Namespace
