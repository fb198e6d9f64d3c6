' Upgrades the InterServices data from version 97 to 98 by queuing two reference-row inserts,
' which the SQL Server base updater receives through FillSqlCommands.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    Friend NotInheritable Class Version0097To0098Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            ' Passes the data worker and the checker, then the source version 97 and the target
            ' version 98.
            MyBase.New(
                      InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       97,
                       98)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            'SF-11/2025 : dette ATM payée
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','DP','Dette payée ATM ');")
            ' Uses the same value DP as the row above, under a second code, FASTAL.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','DP','Dette transférée ATM et payée');")
        End Sub

    End Class

End Namespace
