/*
 * Carries only a location's LocId, split out so the key can be used on its own.
 */
using GallaTor.Domain.Entities;

namespace Lordaren.Elevage.Bellemex.Entities;

public class LocationEntityKey : IEntityKey
{
    public string LocId { get; set; } = null!;
}
