' Replaces the procedure octave.sp_get_OPPORTUNITY_CleRdo at the 163-to-164 step so that
' opportunities can be fetched by OppCleRdo, the key the invoice view joins on. It queues a drop
' and then a create.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    Friend NotInheritable Class Version0163To0164Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 163, 164)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            ' Queued first, because CREATE PROCEDURE fails if the name already exists.
            Me.EnqueueDropProcedure("octave.sp_get_OPPORTUNITY_CleRdo", True)
            ' Returns every OPPORTUNITY column for rows whose OppCleRdo equals the argument, which
            ' is up to 50 characters. A NULL argument matches nothing, and a key shared by several
            ' rows returns all of them.
            Me.EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_OPPORTUNITY_CleRdo" + Environment.NewLine +
                               "       @OppCleRdo varchar(50)" + Environment.NewLine +
                               "AS" + Environment.NewLine +
                               "BEGIN" + Environment.NewLine +
                               "     SELECT * FROM octave.OPPORTUNITY" + Environment.NewLine +
                               "     WHERE OppCleRdo=@OppCleRdo;" + Environment.NewLine +
                               "END")
        End Sub

    End Class

End Namespace
