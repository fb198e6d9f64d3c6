/*
 * Carries only a geographic place's LgId, split out so the key can be used on its own.
 */
using GallaTor.Domain.Entities;

namespace Lordaren.Elevage.Bellemex.Entities;

public class LieuGeographiqueEntityKey : IEntityKey
{
    public string LgId { get; set; } = null!;
}
