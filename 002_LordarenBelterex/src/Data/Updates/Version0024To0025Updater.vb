' Queues one procedure that reads the V_SUIVI_APCA view across all holdings, and passes the
' numbers 24 and 25 to the base updater.
Namespace Lordaren.Belterex.Data.Updates
  Friend NotInheritable Class Version0024To0025Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    Public Sub New()
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 24, 25)
    End Sub

#Region "Private methods"

    Protected Overrides Sub FillSqlCommands()
      ' Unlike the earlier view procedures, this one has no holding filter. For one period and
      ' criterion, it returns every matching view row, sorted by Cheptel.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_V_SUIVI_APCA_PeriodeCritere" & Environment.NewLine &
                      "       @Periode char(6)," & Environment.NewLine &
                      "       @Critere char(6)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT * FROM belterex.V_SUIVI_APCA" & Environment.NewLine &
                      "  WHERE ((Periode=@Periode) AND (Critere=@Critere))" & Environment.NewLine &
                      "  ORDER BY Cheptel" & Environment.NewLine &
                      "END")
    End Sub

#End Region

  End Class
End Namespace
