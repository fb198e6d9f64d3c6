namespace Lordaren.Elevage.Ipg.Models;

/// <summary>
/// Anomalies concernant les cheptels.
/// </summary>
public class VAnoChepBellemexModel : AnoChepBellemexModel
{
    /// <summary>
    /// Indique si le cheptel est bovins.
    /// </summary>
    public bool EstBovins { get; set; }

    /// <summary>
    /// Indique si le cheptel est ovins.
    /// </summary>
    public bool EstOvins { get; set; }

    /// <summary>
    /// Indique si le cheptel est caprins.
    /// </summary>
    public bool EstCaprins { get; set; }

    /// <summary>
    /// Indique si le cheptel est porcins.
    /// </summary>
    public bool EstPorcins { get; set; }

    /// <summary>
    /// Indique si le cheptel est volailles.
    /// </summary>
    public bool EstVolailles { get; set; }

    /// <summary>
    /// Catégorie du cheptel.
    /// </summary>
    public string Categorie { get; set; }

    /// <summary>
    /// Nom de l'éleveur.
    /// </summary>
    public string NomEleveur { get; set; }

    /// <summary>
    /// Commune du tiers.
    /// </summary>
    public string Commune { get; set; }
}
