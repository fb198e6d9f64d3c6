Imports Lordaren.Elevage.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
    Friend NotInheritable Class Version0079To0080Updater
        Inherits BaseSqlServerUpdater

#Region "Constructor"

        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 79, 80)
        End Sub

#End Region

        ''' <summary>
        ''' Rights rows for application 1 are deleted before the application row itself, so no
        ''' rights row is left pointing at an application that no longer exists.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' progs.AUTH_TYPEDROITS
            Enqueue("DELETE FROM progs.AUTH_TYPEDROITS WHERE CdApplication=1;")

            ' progs.AUTH_APPLICATION
            Enqueue("DELETE FROM progs.AUTH_APPLICATION WHERE IdApplication=1;")
            ' After this, the code 'GESTIPG' belongs to IdApplication 8.
            Enqueue("UPDATE progs.AUTH_APPLICATION SET Nom='GestIPG', CodeApplication='GESTIPG' WHERE IdApplication=8;")

        End Sub

    End Class
End Namespace
