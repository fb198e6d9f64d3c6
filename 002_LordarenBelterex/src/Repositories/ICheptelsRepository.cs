using GallaTor.Objets.References;
using Lordaren.Belterex.Entities;
using Lordaren.Belterex.StrongIds;

namespace Lordaren.Belterex.Repositories;

/// <summary>Accès aux cheptels vus comme des tiers.</summary>
public interface ICheptelsRepository
{
	Task<IReadOnlyCollection<Cheptel>> GetAllAsync(CancellationToken cancellationToken);

	Task<Cheptel> GetByIdAsync(TiersCheptelId id, CancellationToken cancellationToken);

	/// <summary>Cheptels actifs d'un département, toutes productions confondues.</summary>
	Task<IReadOnlyCollection<Cheptel>> GetAllActifsAsync(Departement departement, CancellationToken cancellationToken);

	Task<IReadOnlyCollection<TiersCheptelId>> GetAllActifsIdAsync(Departement departement, CancellationToken cancellationToken);

	/// <summary>Cheptels actifs d'un département qui ont la production <paramref name="production"/> ('%' : toutes).</summary>
	Task<IReadOnlyCollection<Cheptel>> GetAllActifsAsync(Departement departement, char production, CancellationToken cancellationToken);

	Task<IReadOnlyCollection<TiersCheptelId>> GetAllActifsIdAsync(Departement departement, char production, CancellationToken cancellationToken);
}
