Namespace GallaTor.Data

	''' <summary>
	''' Fin (réussie) de l'exécution d'une commande.
	''' </summary>
	Public Class EndExecQueryEventArgs
		Inherits EventArgs

		Private ReadOnly _QueryId As Guid
		Private ReadOnly _Duration As TimeSpan


		''' <summary>
		''' Both values are stored as passed. queryId is the same kind of Guid key as
		''' ExecQueryErrorEventArgs.QueryId, so handlers can tell which command finished.
		''' </summary>
		Public Sub New(ByVal queryId As Guid, ByVal duration As TimeSpan)
			Me._QueryId = queryId
			Me._Duration = duration
		End Sub


		Public ReadOnly Property QueryId As Guid
			Get
				Return Me._QueryId
			End Get
		End Property

		''' <summary>
		''' Taken from the raiser, and nothing here checks that it is not negative.
		''' </summary>
		Public ReadOnly Property Duration As TimeSpan
			Get
				Return Me._Duration
			End Get
		End Property

	End Class

End Namespace
