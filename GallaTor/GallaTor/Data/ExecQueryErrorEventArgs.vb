Namespace GallaTor.Data

	''' <summary>
	''' Échec de l'exécution d'une commande : l'exception du fournisseur et le texte de la commande.
	''' </summary>
	Public Class ExecQueryErrorEventArgs
		Inherits EventArgs

		Private ReadOnly _QueryId As Guid
		Private ReadOnly _CommandText As String
		Private ReadOnly _Exception As Exception


		Public Sub New(ByVal queryId As Guid, ByVal commandText As String, ByVal exception As Exception)
			Me._QueryId = queryId
			Me._CommandText = commandText
			Me._Exception = exception
		End Sub


		Public ReadOnly Property QueryId As Guid
			Get
				Return Me._QueryId
			End Get
		End Property

		Public ReadOnly Property CommandText As String
			Get
				Return Me._CommandText
			End Get
		End Property

		Public ReadOnly Property Exception As Exception
			Get
				Return Me._Exception
			End Get
		End Property

	End Class

End Namespace
