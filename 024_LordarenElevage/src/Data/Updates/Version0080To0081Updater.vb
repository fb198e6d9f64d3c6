' Removes all authorization data of the GESTIPG_67 and GESTIPG_68 applications. For each code,
' PurgeAuthForApplication looks up the application id at once. It then queues DELETEs in
' dependency order: rights assignments, right types, then user links and profiles one profile at a
' time, and the application row last.
Imports Lordaren.Elevage.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports Microsoft.Data.SqlClient

Namespace Lordaren.Elevage.Data.Updates
    Friend NotInheritable Class Version0080To0081Updater
        Inherits BaseSqlServerUpdater

#Region "Constructor"

        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 80, 81)
        End Sub

#End Region

#Region "Methods (private)"

        Protected Overrides Sub FillSqlCommands()

            ' progs.AUTH_APPLICATION
            PurgeAuthForApplication("GESTIPG_67")
            PurgeAuthForApplication("GESTIPG_68")

        End Sub

        Private Sub PurgeAuthForApplication(ByVal codeApplication As String)
            ' The id is read now with a parameterized query, then written into each queued DELETE.
            Dim cdApplication As Integer = CInt(DatabaseWorker.ExecuteScalar(CommandType.Text, "SELECT IdApplication FROM progs.AUTH_APPLICATION WHERE CodeApplication=@CodeApplication;", New SqlParameter("@CodeApplication", codeApplication)))
            Enqueue("DELETE FROM progs.AUTH_DROITAFFECTE WHERE CdApplication={0};".ToFormatInvariant(cdApplication))
            Enqueue("DELETE FROM progs.AUTH_TYPEDROITS WHERE CdApplication={0};".ToFormatInvariant(cdApplication))

            ' Profile ids are read before any DELETE runs, because the DELETEs are only queued at
            ' this point.
            Dim dt As DataTable = DatabaseWorker.GetDataTable(CommandType.Text, "SELECT IdProfil FROM progs.AUTH_PROFILS WHERE CdApplication={0};".ToFormatInvariant(cdApplication))
            For Each dr As DataRow In dt.Rows
                Dim cdProfil As Integer = CInt(dr("IdProfil"))
                ' A profile's user links are removed before the profile row itself.
                Enqueue("DELETE FROM progs.AUTH_USERPROFILS WHERE CdProfil={0};".ToFormatInvariant(cdProfil))
                Enqueue("DELETE FROM progs.AUTH_PROFILS WHERE IdProfil={0};".ToFormatInvariant(cdProfil))
            Next

            ' The application row is removed last, after every queued row that refers to its id.
            Enqueue("DELETE FROM progs.AUTH_APPLICATION WHERE IdApplication={0};".ToFormatInvariant(cdApplication))
        End Sub

#End Region

    End Class
End Namespace
