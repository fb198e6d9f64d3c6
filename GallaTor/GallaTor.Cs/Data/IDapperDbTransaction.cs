namespace GallaTor.Data;

/// <summary>Accès aux données qui peut travailler dans la transaction d'un autre worker.</summary>
public interface IDapperDbTransaction
{
	/// <summary>Les commandes passent par <paramref name="worker"/>, donc dans sa transaction, jusqu'à DetachExternalTransaction.</summary>
	void JoinExternalTransaction(DapperDBWorker worker);

	/// <summary>Vrai quand un worker extérieur a été rejoint et que sa transaction est en cours.</summary>
	bool HasExternalTransactionRunning { get; }

	/// <summary>Revient au worker propre.</summary>
	void DetachExternalTransaction();
}
