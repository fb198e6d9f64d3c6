/*
 * Keys an anomaly row by Cheptel, CodeEntBellemex and a byte Synchro value, all three mapped
 * together into AnoChepBellemexId.
 */
using GallaTor.Domain.Entities;

namespace Lordaren.Elevage.Ipg.Entities;

public class AnoChepBellemexEntityKey : IEntityKey
{
    public string Cheptel { get; set; } = null!;
    public string CodeEntBellemex { get; set; } = null!;
    public byte Synchro { get; set; }
}
