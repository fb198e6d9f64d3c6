Namespace GallaTor.Data

	''' <summary>
	''' Une source de données qui sait ouvrir, valider et annuler une transaction identifiée par un Guid.
	''' </summary>
	Public Interface IDatabaseTransaction

		''' <summary>Vrai entre BeginTransaction et la fin de la transaction.</summary>
		ReadOnly Property IsTransactionRunning As Boolean

		Function BeginTransaction() As Guid

		Function CommitTransaction(ByVal transactionId As Guid) As Boolean

		Function RollbackTransaction(ByVal transactionId As Guid) As Boolean

	End Interface

End Namespace
