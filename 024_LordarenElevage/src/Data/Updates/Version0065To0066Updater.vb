' Moves the ede schema from version 65 to 66 by removing five procedures and then four MAT_*
' tables. The procedures are dropped before the tables in the queue. Dropping a table removes its
' rows, and no data is copied elsewhere first.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

    Friend NotInheritable Class Version0065To0066Updater

        Inherits BaseSqlServerUpdater


        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 65, 66)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            EnqueueDropProcedure("ede.Action_MAT_AGENT", True)
            EnqueueDropProcedure("ede.Action_MAT_ABONNEMENT", True)
            EnqueueDropProcedure("ede.sp_getchevauchement_MAT_ABONNEMENT", True)
            EnqueueDropProcedure("ede.Action_MAT_HABILIT_AGENT", True)
            EnqueueDropProcedure("ede.Action_MAT_SUIVI", True)

            ' The tables are dropped in this listed order, one queued command each.
            EnqueueDropTable("ede.MAT_SUIVI", True)
            EnqueueDropTable("ede.MAT_HABILIT_AGENT", True)
            EnqueueDropTable("ede.MAT_ABONNEMENT", True)
            EnqueueDropTable("ede.MAT_AGENT", True)

        End Sub

    End Class

End Namespace
