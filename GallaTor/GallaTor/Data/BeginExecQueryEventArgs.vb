Namespace GallaTor.Data

	''' <summary>
	''' Début de l'exécution d'une commande.
	''' </summary>
	Public Class BeginExecQueryEventArgs
		Inherits EventArgs

		''' <summary>
		''' Execute in DBWorker creates this identifier for each command, and the matching
		''' EndExecQuery or ExecQueryError event carries the same value, so a listener can pair the
		''' start and end of a command.
		''' </summary>
		Private ReadOnly _QueryId As Guid
		Private ReadOnly _CommandType As CommandType
		Private ReadOnly _CommandText As String


		''' <summary>
		''' The three values are set only here and are exposed read-only.
		''' </summary>
		Public Sub New(ByVal queryId As Guid, ByVal commandType As CommandType, ByVal commandText As String)
			Me._QueryId = queryId
			Me._CommandType = commandType
			Me._CommandText = commandText
		End Sub


		Public ReadOnly Property QueryId As Guid
			Get
				Return Me._QueryId
			End Get
		End Property

		Public ReadOnly Property CommandType As CommandType
			Get
				Return Me._CommandType
			End Get
		End Property

		Public ReadOnly Property CommandText As String
			Get
				Return Me._CommandText
			End Get
		End Property

	End Class

End Namespace
