/*
 * Holder key made of the country code PaysDetenteur and the holder number NumDetenteur, both
 * strings.
 */
using GallaTor.Domain.Models;

namespace Lordaren.Belterex.Models;

public class PaysDetenteurModelKey : IModelKey
{
    public string PaysDetenteur { get; set; } = null!;
    public string NumDetenteur { get; set; } = null!;
}
