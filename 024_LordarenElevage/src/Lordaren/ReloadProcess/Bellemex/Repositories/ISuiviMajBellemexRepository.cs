using Lordaren.ReloadProcess.Bellemex.Entities;
using Lordaren.ReloadProcess.Bellemex.StrongIds;

namespace Lordaren.ReloadProcess.Bellemex.Repositories;

/// <summary>Suivi des rechargements des tables BELLEMEX.</summary>
public interface ISuiviMajBellemexRepository
{
	/// <summary>Commande qui enregistre le suivi, les dates écrites au format <paramref name="dateFormat"/>.</summary>
	string GetSqlCommand(SuiviMajBellemex suivi, string dateFormat);

	/// <summary>Date de la dernière modification des lignes de la table.</summary>
	Task<DateTime?> GetMaxDateLastModifAsync(SuiviMajBellemexId tableName, CancellationToken cancellationToken);
}
