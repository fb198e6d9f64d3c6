Imports System.Data.Common
Imports Oracle.ManagedDataAccess.Client

Namespace GallaTor.Data.Oracle

	''' <summary>
	''' Worker Oracle (client managé Oracle). Le schéma est celui des objets interrogés.
	''' </summary>
	Public MustInherit Class OracleWorker
		Inherits DBWorker


		Protected Sub New(ByVal sCnxString As String, ByVal sDatabaseName As String, ByVal schema As String)
			MyBase.New(sCnxString, sDatabaseName, schema)
		End Sub


		Protected Overrides Function CreateConnection(ByVal connectionString As String) As DbConnection
			Return New OracleConnection(connectionString)
		End Function

		Protected Overrides Function CreateDataAdapter() As DbDataAdapter
			Return New OracleDataAdapter()
		End Function

	End Class

End Namespace
