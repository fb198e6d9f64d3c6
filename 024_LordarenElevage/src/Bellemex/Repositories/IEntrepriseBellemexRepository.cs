/*
 * Declares cancellable asynchronous company lookups: the full list, a single company by strong id,
 * Bellemex code or holder number, and a count of the companies that share a holder number.
 */
using Lordaren.Elevage.Bellemex.Entities;
using Lordaren.Elevage.Bellemex.StrongIds;

namespace Lordaren.Elevage.Bellemex.Repositories;

/// <summary>Accès aux entreprises BELLEMEX, avec leurs adresses.</summary>
public interface IEntrepriseBellemexRepository
{
	Task<IReadOnlyCollection<EntrepriseBellemex>> GetAllAsync(CancellationToken cancellationToken);

	Task<EntrepriseBellemex> GetByIdAsync(EntrepriseBellemexId id, CancellationToken cancellationToken);

	Task<EntrepriseBellemex> GetByCodeBellemexAsync(string codeBellemex, CancellationToken cancellationToken);

	/// <summary>
	/// Returns one company, while GetCountNumDetenteurAsync tells how many companies carry the same
	/// number.
	/// </summary>
	Task<EntrepriseBellemex> GetByNumDetenteurAsync(string numDetenteur, CancellationToken cancellationToken);

	/// <summary>Nombre d'entreprises qui portent le numéro de détenteur.</summary>
	Task<int> GetCountNumDetenteurAsync(string numDetenteur, CancellationToken cancellationToken);
}
