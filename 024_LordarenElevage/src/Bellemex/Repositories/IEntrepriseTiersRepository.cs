using Lordaren.Elevage.Bellemex.Entities;

namespace Lordaren.Elevage.Bellemex.Repositories;

/// <summary>Accès aux entreprises BELLEMEX vues comme des tiers, avec leurs adresses.</summary>
public interface IEntrepriseTiersRepository
{
	Task<EntrepriseTiers> GetByNumDetenteurAsync(string numDetenteur, CancellationToken cancellationToken);

	Task<EntrepriseTiers> GetByCodeBellemexAsync(string codeBellemex, CancellationToken cancellationToken);
}
