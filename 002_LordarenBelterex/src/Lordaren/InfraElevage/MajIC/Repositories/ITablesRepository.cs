using GallaTor.Data;
using Lordaren.InfraElevage.MajIC.Entities;
using Lordaren.InfraElevage.MajIC.StrongIds;

namespace Lordaren.InfraElevage.MajIC.Repositories;

/// <summary>Tables des éléments ; la lecture peut se faire dans la transaction du chargement.</summary>
public interface ITablesRepository : IDapperDbTransaction
{
	Task<IReadOnlyCollection<Table>> GetAllByElementAsync(ElementId elementId, CancellationToken cancellationToken);
}
