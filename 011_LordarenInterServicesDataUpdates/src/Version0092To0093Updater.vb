' Queues one CREATE PROCEDURE statement through the base SQL Server updater, which is given a data
' worker, a checker and the pair 92, 93.
Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates
Friend NotInheritable Class Version0092To0093Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater


    Public Sub New()
        MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 92, 93)
    End Sub


    Protected Overrides Sub FillSqlCommands()

        ' COUNT(*) always returns exactly one row, and that row holds 0 when no octave.ENTERPRISE
        ' row has the given EntNumDet.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE octave.sp_getcount_ENTERPRISE_NumDet" & Environment.NewLine &
                               "       @NumDetenteur varchar(12)" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "     SELECT COUNT(*) FROM octave.ENTERPRISE" & Environment.NewLine &
                               "     WHERE EntNumDet=@NumDetenteur;" & Environment.NewLine &
                               "END")

    End Sub

End Class
End Namespace
