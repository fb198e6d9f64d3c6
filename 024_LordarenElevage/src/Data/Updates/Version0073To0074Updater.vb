' Moves the database from version 73 to 74 by queuing two INSERTs into progs.AUTH_APPLICATION, one
' for each task application code, T_GESTIPG and T_MAJIC.
Imports Lordaren.Elevage.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
    Friend NotInheritable Class Version0073To0074Updater
        Inherits BaseSqlServerUpdater

#Region "Constructor"

        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 73, 74)
        End Sub

#End Region

#Region "Methods"

        Protected Overrides Sub FillSqlCommands()

            ' progs.AUTH_APPLICATION
            Enqueue("INSERT INTO progs.AUTH_APPLICATION (Nom, CodeApplication) VALUES ('Task Gest''IPG', 'T_GESTIPG');")
            ' The doubled single quote escapes an apostrophe inside the SQL literal, so the stored
            ' Nom holds a single apostrophe.
            Enqueue("INSERT INTO progs.AUTH_APPLICATION (Nom, CodeApplication) VALUES ('Task Maj''IC', 'T_MAJIC');")

        End Sub

#End Region

    End Class
End Namespace
