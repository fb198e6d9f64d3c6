/*
 * Identifies an address by three values together: the owning record's OctParentId, TypeTable and
 * TypeAdresse.
 */
using GallaTor.Domain.Entities;

namespace Lordaren.Elevage.Bellemex.Entities;

public class AdresseEntityKey : IEntityKey
{
    public string OctParentId { get; set; } = null!;
    public int TypeTable { get; set; }
    public int TypeAdresse { get; set; }
}
