Imports Lordaren.Elevage.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions

Namespace Lordaren.Elevage.Data.Updates
    Friend NotInheritable Class Version0075To0076Updater
        Inherits BaseSqlServerUpdater

#Region "Constructor"

        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 75, 76)
        End Sub

#End Region

#Region "Methods (private)"

        Protected Overrides Sub FillSqlCommands()

            ' progs.AUTH_USERS.AllowedOrganismes : suppression des organismes 'ENV67' et 'ECO67'
            Dim dtUsers As DataTable = DatabaseWorker.GetDataTable(CommandType.Text, "SELECT * FROM progs.AUTH_USERS;")
            ' Every user row gets an UPDATE, even when nothing was removed from it.
            For Each row As DataRow In dtUsers.Rows
                Dim userId As Integer = CInt(row("IdUser"))
                Dim allowedOrganismes As String = row("AllowedOrganismes").ToString()

                ' Only codes preceded by ';' are removed. A ';' is put in front of the list so that a
                ' code at the very start is removed too, and taken off again afterwards.
                allowedOrganismes = (";" & allowedOrganismes).Replace(";ENV67", "")
                allowedOrganismes = allowedOrganismes.Replace(";ECO67", "")
                If allowedOrganismes.StartsWith(";") Then allowedOrganismes = allowedOrganismes.Substring(1)

                ' A NULL AllowedOrganismes reads as an empty string here, so it is written back as
                ' ''. Quotes are doubled because the value is spliced into the SQL text.
                Enqueue("UPDATE progs.AUTH_USERS SET AllowedOrganismes='{1}' WHERE IdUser={0};".ToFormatInvariant(userId, allowedOrganismes.Replace("'", "''")))
            Next

        End Sub

#End Region

    End Class
End Namespace
