/*
 * Herd key made of the country code CpCheptel and the herd number Cheptel, both strings.
 */
using GallaTor.Domain.Models;

namespace Lordaren.Belterex.Models;

public class PaysCheptelModelKey : IModelKey
{
    public string CpCheptel { get; set; } = null!;
    public string Cheptel { get; set; } = null!;
}
