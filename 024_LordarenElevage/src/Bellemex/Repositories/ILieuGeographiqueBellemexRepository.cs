/*
 * Declares cancellable asynchronous lookups of geographic locations. Single results come by strong
 * id, by a PaysCheptelId or by identification code; read-only collections cover all locations, or
 * those of one company or establishment.
 */
using Lordaren.Belterex.StrongIds;
using Lordaren.Elevage.Bellemex.Entities;
using Lordaren.Elevage.Bellemex.StrongIds;

namespace Lordaren.Elevage.Bellemex.Repositories;

/// <summary>Accès aux lieux géographiques BELLEMEX, avec leur adresse juridique.</summary>
public interface ILieuGeographiqueBellemexRepository
{
	Task<LieuGeographiqueBellemex> GetByIdAsync(LieuGeographiqueBellemexId id, CancellationToken cancellationToken);

	Task<LieuGeographiqueBellemex> GetByCheptelAsync(PaysCheptelId id, CancellationToken cancellationToken);

	Task<LieuGeographiqueBellemex> GetByCodeIdentificationAsync(string codeIdentification, CancellationToken cancellationToken);

	Task<IReadOnlyCollection<LieuGeographiqueBellemex>> GetAllAsync(CancellationToken cancellationToken);

	/// <summary>
	/// These filters use the same strong-id types as the entity's EntrepriseId and EtablissementId
	/// properties.
	/// </summary>
	Task<IReadOnlyCollection<LieuGeographiqueBellemex>> GetAllByEntrepriseAsync(EntrepriseBellemexId id, CancellationToken cancellationToken);

	Task<IReadOnlyCollection<LieuGeographiqueBellemex>> GetAllByEtablissementAsync(EtablissementBellemexId id, CancellationToken cancellationToken);
}
