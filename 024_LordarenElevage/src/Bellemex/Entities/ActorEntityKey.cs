/*
 * Carries only an actor's ActId, split out so the key can be used on its own.
 */
using GallaTor.Domain.Entities;

namespace Lordaren.Elevage.Bellemex.Entities;

public class ActorEntityKey : IEntityKey
{
    public string ActId { get; set; } = null!;
}
