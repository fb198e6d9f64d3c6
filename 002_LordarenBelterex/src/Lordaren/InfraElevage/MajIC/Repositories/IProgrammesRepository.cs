using Lordaren.InfraElevage.MajIC.Entities;
using Lordaren.InfraElevage.MajIC.StrongIds;

namespace Lordaren.InfraElevage.MajIC.Repositories;

public interface IProgrammesRepository
{
	/// <summary>Le programme, null s'il n'existe pas.</summary>
	Task<Programme> GetByIdAsync(ProgrammeId id, CancellationToken cancellationToken);
}
