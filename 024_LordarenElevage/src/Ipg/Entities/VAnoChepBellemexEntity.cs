/*
 * Extends the anomaly row with five species flags, a Categorie, NomEleveur and Commune, so one
 * object carries the anomaly and these descriptive fields.
 */
namespace Lordaren.Elevage.Ipg.Entities;

public class VAnoChepBellemexEntity : AnoChepBellemexEntity
{
    public bool EstBovins { get; set; }
    public bool EstOvins { get; set; }
    public bool EstCaprins { get; set; }
    public bool EstPorcins { get; set; }
    public bool EstVolailles { get; set; }
    public string Categorie { get; set; } = null!;
    public string NomEleveur { get; set; } = null!;
    public string Commune { get; set; } = null!;
}
