Namespace GallaTor.Data

	''' <summary>
	''' Événements d'exécution de commandes.
	''' </summary>
	Public Interface IDataQueryExecEvents
		Event BeginExecQuery As EventHandler(Of BeginExecQueryEventArgs)
		Event EndExecQuery As EventHandler(Of EndExecQueryEventArgs)
		Event ExecQueryError As EventHandler(Of ExecQueryErrorEventArgs)

		''' <summary>
		''' Lets callers check whether a command is running without pairing BeginExecQuery against
		''' EndExecQuery and ExecQueryError themselves.
		''' </summary>
		ReadOnly Property IsExecutingQuery As Boolean
	End Interface

End Namespace
