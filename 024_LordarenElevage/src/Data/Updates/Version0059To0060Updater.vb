' Removes the CLIENTS, PORC_INFO and OC_INFO tables from the ede schema, together with their
' action procedures and the CLIENTS trigger, as the step from version 59 to 60.
Namespace Lordaren.Elevage.Data.Updates

    Friend NotInheritable Class Version0059To0060Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

#Region "Constructor"

        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 59, 60)
        End Sub

#End Region

#Region "Private Methods"

        Protected Overrides Sub FillSqlCommands()

            ' For each table, its trigger and procedure are dropped before the table itself.
            Me.EnqueueDropTrigger("ede.CLIENTS_triud", True)
            Me.EnqueueDropProcedure("ede.Action_CLIENTS", True)
            Me.EnqueueDropTable("ede.CLIENTS", True)

            Me.EnqueueDropProcedure("ede.Action_PORC_INFO", True)
            Me.EnqueueDropTable("ede.PORC_INFO", True)

            Me.EnqueueDropProcedure("ede.Action_OC_INFO", True)
            Me.EnqueueDropTable("ede.OC_INFO", True)

        End Sub

#End Region

    End Class

End Namespace
