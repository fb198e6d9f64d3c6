' Queues one index on QVAE and three multi-column statistics on QVAE and MVT, and passes the
' numbers 25 and 26 to the base updater.
Namespace Lordaren.Belterex.Data.Updates
  Friend NotInheritable Class Version0025To0026Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    Public Sub New()
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 25, 26)
    End Sub

#Region "Private methods"

    Protected Overrides Sub FillSqlCommands()
      ' The key leads with Periode and Critere, the columns that
      ' sp_getcol_V_SUIVI_APCA_PeriodeCritere filters on, then Cheptel, its sort column. Valeur is
      ' carried in the index leaf, so it need not be read from the table.
      EnqueueWithInfo("CREATE NONCLUSTERED INDEX QVAE_idx5 ON [belterex].[QVAE]" & Environment.NewLine &
                      "(" & Environment.NewLine &
                      vbTab & "[Periode] ASC," & Environment.NewLine &
                      vbTab & "[Critere] ASC," & Environment.NewLine &
                      vbTab & "[Cheptel] ASC" & Environment.NewLine &
                      ")" & Environment.NewLine &
                      "INCLUDE ( [Valeur]) WITH (SORT_IN_TEMPDB = OFF, IGNORE_DUP_KEY = OFF, DROP_EXISTING = OFF, ONLINE = OFF) ON [INDEX]")

      Enqueue("CREATE STATISTICS [QVAE_Stat1] ON [belterex].[QVAE]([Periode], [Cheptel])")
      Enqueue("CREATE STATISTICS [MVT_Stat1] ON [belterex].[MVT]([CauseS], [TDsortie], [Cheptel])")
      Enqueue("CREATE STATISTICS [MVT_Stat2] ON [belterex].[MVT]([TDsortie], [Cheptel])")
    End Sub

#End Region

  End Class
End Namespace
