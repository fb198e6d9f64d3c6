' Queues the SQL that moves the database from version 68 to 69, replacing stored procedure
' belterex.sp_SPGLAF_CL_ACTIVITE with one whose body only runs stats.Reload_CL_BILAN_ACTIVITE.
Namespace Lordaren.Belterex.Data.Updates
  Friend NotInheritable Class Version0068To0069Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    Public Sub New()
      ' Hands the base updater a data worker, a checker and the version pair 68 and 69 that this
      ' update applies to.
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 68, 69)
    End Sub

    Protected Overrides Sub FillSqlCommands()

      '----------------------------------------------------------------------------------
      MyBase.EnqueueDropProcedure("belterex.sp_SPGLAF_CL_ACTIVITE", True)
      MyBase.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPGLAF_CL_ACTIVITE" & Environment.NewLine &
                             "AS" & Environment.NewLine &
                             "BEGIN" & Environment.NewLine &
                             Environment.NewLine &
                             "  /* Rechargement de la table des bilans d'activité CL */" & Environment.NewLine &
                             "  EXEC stats.Reload_CL_BILAN_ACTIVITE;" & Environment.NewLine &
                             Environment.NewLine &
                             Environment.NewLine &
                             "END")

    End Sub

  End Class

End Namespace
