Imports System.Data.Common
Imports System.Data.OleDb

Namespace GallaTor.Data.Common

	''' <summary>
	''' Worker OLE DB (System.Data.OleDb), par exemple pour lire des classeurs Excel.
	''' </summary>
	Public MustInherit Class OleDBWorker
		Inherits DBWorker


		Protected Sub New(ByVal sCnxString As String, ByVal sDatabaseName As String, ByVal schema As String)
			MyBase.New(sCnxString, sDatabaseName, schema)
		End Sub


		''' <summary>
		''' The connection is returned unopened; DBWorker opens it itself, either for a single
		''' command or for the worker's transaction.
		''' </summary>
		Protected Overrides Function CreateConnection(ByVal connectionString As String) As DbConnection
			Return New OleDbConnection(connectionString)
		End Function

		Protected Overrides Function CreateDataAdapter() As DbDataAdapter
			Return New OleDbDataAdapter()
		End Function

		''' <summary>
		''' "Provider=…;Data Source=…" suivi des propriétés supplémentaires telles quelles
		''' (ex. ";Extended Properties=""Excel 8.0;HDR=Yes""").
		''' </summary>
		Public Shared Function BuildConnectionString(ByVal provider As String, ByVal dataSource As String, ByVal extendedProperties As String) As String
			' An empty string is rejected just like null, and both raise ArgumentNullException.
			If (String.IsNullOrEmpty(provider)) Then Throw New ArgumentNullException("provider")
			If (String.IsNullOrEmpty(dataSource)) Then Throw New ArgumentNullException("dataSource")

			' The builder formats and escapes only the provider and the data source; the extended
			' properties are appended afterwards exactly as given.
			Dim builder As New DbConnectionStringBuilder()
			builder("Provider") = provider
			builder("Data Source") = dataSource
			Dim result As String = builder.ConnectionString
			If (String.IsNullOrEmpty(extendedProperties)) Then Return result
			' A ";" is added only when one is missing: "HDR=Yes" gains a ";" before it, while
			' ";HDR=Yes" is appended unchanged.
			If (Not extendedProperties.StartsWith(";", StringComparison.Ordinal)) Then result &= ";"
			Return result & extendedProperties
		End Function

	End Class

End Namespace
