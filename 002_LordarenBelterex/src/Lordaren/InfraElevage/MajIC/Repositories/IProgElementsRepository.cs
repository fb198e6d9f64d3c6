using Lordaren.InfraElevage.MajIC.Entities;
using Lordaren.InfraElevage.MajIC.StrongIds;

namespace Lordaren.InfraElevage.MajIC.Repositories;

/// <summary>Éléments des programmes.</summary>
public interface IProgElementsRepository
{
	Task<IReadOnlyCollection<Element>> GetAllByProgrammeAsync(ProgrammeId programmeId, CancellationToken cancellationToken);

	/// <summary>Retire l'élément du programme ; faux s'il n'y était pas.</summary>
	Task<bool> DeleteAsync(ProgElementId id, CancellationToken cancellationToken);
}
