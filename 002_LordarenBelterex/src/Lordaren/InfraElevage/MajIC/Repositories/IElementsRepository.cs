/*
 * Looks up one reload element by its identifier, asynchronously and with cancellation.
 */
using Lordaren.InfraElevage.MajIC.Entities;
using Lordaren.InfraElevage.MajIC.StrongIds;

namespace Lordaren.InfraElevage.MajIC.Repositories;

public interface IElementsRepository
{
	/// <summary>L'élément, null s'il n'existe pas.</summary>
	Task<Element> GetByIdAsync(ElementId id, CancellationToken cancellationToken);
}
