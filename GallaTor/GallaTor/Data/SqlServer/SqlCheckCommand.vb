Imports Microsoft.Data.SqlClient

Namespace GallaTor.Data.SqlServer

	''' <summary>
	''' Vérification d'un module stocké (procédure, vue, fonction ou déclencheur) : sys.sp_refreshsqlmodule
	''' le recompile d'après les objets qu'il utilise, dans une transaction annulée aussitôt.
	''' </summary>
	Public NotInheritable Class SqlCheckCommand

		Private Const CheckSql As String =
			"BEGIN TRANSACTION;" & ControlChars.CrLf &
			"BEGIN TRY" & ControlChars.CrLf &
			"  EXEC sys.sp_refreshsqlmodule @name = @Module;" & ControlChars.CrLf &
			"END TRY" & ControlChars.CrLf &
			"BEGIN CATCH" & ControlChars.CrLf &
			"  IF @@TRANCOUNT > 0 ROLLBACK TRANSACTION;" & ControlChars.CrLf &
			"  THROW;" & ControlChars.CrLf &
			"END CATCH" & ControlChars.CrLf &
			"IF @@TRANCOUNT > 0 ROLLBACK TRANSACTION;"

		Private ReadOnly _ModuleName As String


		''' <summary>
		''' moduleName : "schema.nom".
		''' </summary>
		Public Sub New(ByVal moduleName As String)
			If (String.IsNullOrWhiteSpace(moduleName)) Then Throw New ArgumentNullException("moduleName")
			Me._ModuleName = moduleName
		End Sub


		Public ReadOnly Property ModuleName As String
			Get
				Return Me._ModuleName
			End Get
		End Property


		Friend Function Execute(ByVal worker As SqlServerWorker) As QueryResult
			Return worker.ExecuteNonQuery(CommandType.Text, CheckSql, New SqlParameter("@Module", SqlDbType.NVarChar, 776) With {.Value = Me._ModuleName})
		End Function

	End Class

End Namespace
