Imports System.Data.Common
Imports Npgsql

Namespace GallaTor.Data.PostgreSql

	''' <summary>
	''' Worker PostgreSQL (Npgsql). Le nom de la base est lu dans la chaîne de connexion.
	''' </summary>
	Public MustInherit Class PostgreSqlWorker
		Inherits DBWorker


		Protected Sub New(ByVal sCnxString As String, ByVal schema As String)
			' The database name comes from the connection string's Database key through a shared
			' helper, because it must be known before the base constructor runs; an empty
			' connection string gives an empty name.
			MyBase.New(sCnxString, DatabaseFromConnectionString(sCnxString), schema)
		End Sub


		Protected Overrides Function CreateConnection(ByVal connectionString As String) As DbConnection
			Return New NpgsqlConnection(connectionString)
		End Function

		Protected Overrides Function CreateDataAdapter() As DbDataAdapter
			Return New NpgsqlDataAdapter()
		End Function

		Public Overrides ReadOnly Property Serveur As String
			Get
				' Returns an empty string for a missing connection string instead of parsing it.
				If (String.IsNullOrEmpty(Me.ChaineConnexion)) Then Return String.Empty
				' Host is parsed again from ChaineConnexion on each call, so it always follows
				' what that property currently returns.
				Return New NpgsqlConnectionStringBuilder(Me.ChaineConnexion).Host
			End Get
		End Property

		Private Shared Function DatabaseFromConnectionString(ByVal sCnxString As String) As String
			If (String.IsNullOrEmpty(sCnxString)) Then Return String.Empty
			Return New NpgsqlConnectionStringBuilder(sCnxString).Database
		End Function

	End Class

End Namespace
