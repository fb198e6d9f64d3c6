' Defines the update step from 106 to 107, whose only command, queued in FillSqlCommands, inserts
' one row into dbo.REF_DIVERS, setting its CodeRef, ValRef and LibRef columns.
Namespace Lordaren.InterServices.Data.Updates

  Friend NotInheritable Class Version0106To0107Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    Public Sub New()
      MyBase.New(InterServicesDataWorker.NewInstance(),
                 New InterServicesDataChecker(),
                 106,
                 107)
    End Sub

#Region " BaseClass Implementations "

    Protected Overrides Sub FillSqlCommands()
      MyBase.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('BOMOTR','O','Code Octave');")

    End Sub

#End Region

  End Class

End Namespace
