/*
 * Carries only an enterprise's EntId, split out so the key can be used on its own.
 */
using GallaTor.Domain.Entities;

namespace Lordaren.Elevage.Bellemex.Entities;

public class EnterpriseEntityKey : IEntityKey
{
    public string EntId { get; set; } = null!;
}
