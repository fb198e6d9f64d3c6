/*
 * Declares the reads and writes on cheptel/BELLEMEX anomalies, keyed by AnoChepBellemexId (the
 * tiers plus the synchronisation indicator). Every operation takes a cancellation token.
 */
using Lordaren.Elevage.Ipg.Entities;
using Lordaren.Elevage.Ipg.StrongIds;

namespace Lordaren.Elevage.Ipg.Repositories;

/// <summary>Accès aux anomalies entre les cheptels et BELLEMEX.</summary>
public interface IAnoCheptBellemexRepository
{
	Task<IReadOnlyCollection<AnoChepBellemex>> GetAllAsync(CancellationToken cancellationToken);

	/// <summary>
	/// statut is the same single character that AnoChepBellemex.Statut holds.
	/// </summary>
	Task<IReadOnlyCollection<AnoChepBellemex>> GetAllByStatutAsync(char statut, CancellationToken cancellationToken);

	Task<AnoChepBellemex> GetByIdAsync(AnoChepBellemexId id, CancellationToken cancellationToken);

	Task<bool> InsertWithPkAsync(AnoChepBellemex entity, CancellationToken cancellationToken);

	/// <summary>
	/// Unlike InsertWithPkAsync, this returns the stored entity instead of a success flag.
	/// </summary>
	Task<AnoChepBellemex> InsertGetEntityWithPkAsync(AnoChepBellemex entity, CancellationToken cancellationToken);

	/// <summary>Insère toutes les anomalies ou aucune.</summary>
	Task<bool> InsertManyAsync(IEnumerable<AnoChepBellemex> entities, CancellationToken cancellationToken);

	Task<bool> UpdateAsync(AnoChepBellemex entity, CancellationToken cancellationToken);

	/// <summary>
	/// This is paired with UpdateAsync in the same way: it returns the entity rather than a flag.
	/// </summary>
	Task<AnoChepBellemex> UpdateGetEntityAsync(AnoChepBellemex entity, CancellationToken cancellationToken);

	Task<bool> DeleteAsync(AnoChepBellemexId id, CancellationToken cancellationToken);
}
