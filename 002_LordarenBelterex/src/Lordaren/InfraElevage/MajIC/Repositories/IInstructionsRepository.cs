using GallaTor.Data;
using Lordaren.InfraElevage.MajIC.Entities;
using Lordaren.InfraElevage.MajIC.StrongIds;

namespace Lordaren.InfraElevage.MajIC.Repositories;

/// <summary>Instructions des tables ; la lecture peut se faire dans la transaction du chargement.</summary>
public interface IInstructionsRepository : IDapperDbTransaction
{
	Task<IReadOnlyCollection<Instruction>> GetAllByTableAsync(TableId tableId, CancellationToken cancellationToken);
}
