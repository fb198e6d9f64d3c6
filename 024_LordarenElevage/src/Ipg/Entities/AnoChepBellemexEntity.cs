/*
 * Holds one anomaly row, with an int code, its label, its date and a one-character status, on top
 * of the three-part key from AnoChepBellemexEntityKey.
 */
using GallaTor.Domain.Entities;

namespace Lordaren.Elevage.Ipg.Entities;

public class AnoChepBellemexEntity : AnoChepBellemexEntityKey, IEntity
{
    public string IdEntBellemex { get; set; } = null!;
    public int CodeAnomalie { get; set; }
    public string LibelleAnomalie { get; set; } = null!;
    public DateTime DtAnomalie { get; set; }
    public char Statut { get; set; }
}
