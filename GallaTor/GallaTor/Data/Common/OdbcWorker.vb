Imports System.Data.Common
Imports System.Data.Odbc

Namespace GallaTor.Data.Common

	''' <summary>
	''' Worker ODBC (System.Data.Odbc).
	''' </summary>
	Public MustInherit Class OdbcWorker
		Inherits DBWorker


		Protected Sub New(ByVal sCnxString As String, ByVal sDatabaseName As String, ByVal schema As String)
			MyBase.New(sCnxString, sDatabaseName, schema)
		End Sub


		Protected Overrides Function CreateConnection(ByVal connectionString As String) As DbConnection
			Return New OdbcConnection(connectionString)
		End Function

		Protected Overrides Function CreateDataAdapter() As DbDataAdapter
			Return New OdbcDataAdapter()
		End Function

		''' <summary>
		''' Chaîne de connexion sur une source de données (DSN) avec utilisateur et mot de passe.
		''' </summary>
		Public Shared Function BuildConnectionString(ByVal dsn As String, ByVal userId As String, ByVal password As String) As String
			Dim builder As New DbConnectionStringBuilder(True)
			builder("DSN") = dsn
			builder("UID") = userId
			builder("PWD") = password
			Return builder.ConnectionString
		End Function

	End Class

End Namespace
