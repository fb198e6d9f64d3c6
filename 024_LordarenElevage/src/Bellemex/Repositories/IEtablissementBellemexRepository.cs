/*
 * Declares cancellable asynchronous establishment lookups. Only the strong-id lookup returns a
 * single entity; every other lookup returns a read-only collection, so SIRET, Numagrit and
 * establishment code are not treated as unique here.
 */
using Lordaren.Elevage.Bellemex.Entities;
using Lordaren.Elevage.Bellemex.StrongIds;

namespace Lordaren.Elevage.Bellemex.Repositories;

/// <summary>Accès aux établissements BELLEMEX, avec leurs adresses.</summary>
public interface IEtablissementBellemexRepository
{
	Task<EtablissementBellemex> GetByIdAsync(EtablissementBellemexId id, CancellationToken cancellationToken);

	Task<IReadOnlyCollection<EtablissementBellemex>> GetAllAsync(CancellationToken cancellationToken);

	/// <summary>
	/// Takes the parent company's strong id, not its Bellemex code.
	/// </summary>
	Task<IReadOnlyCollection<EtablissementBellemex>> GetAllByEntrepriseAsync(EntrepriseBellemexId id, CancellationToken cancellationToken);

	Task<IReadOnlyCollection<EtablissementBellemex>> GetAllBySiretAsync(string siret, CancellationToken cancellationToken);

	Task<IReadOnlyCollection<EtablissementBellemex>> GetAllByNumagritAsync(string numagrit, CancellationToken cancellationToken);

	Task<IReadOnlyCollection<EtablissementBellemex>> GetAllByCodeEtablissementAsync(string codeEtablissement, CancellationToken cancellationToken);
}
