namespace Lordaren.Elevage.Ipg.Models;

/// <summary>
/// Anomalies concernant les cheptels.
/// </summary>
public class AnoChepBellemexModel : AnoChepBellemexModelKey,
                                   GallaTor.Domain.Models.IModel
{
    /// <summary>
    /// Identifiant joignable de l'entreprise en table <c>ENT_BELLEMEX</c>.
    /// </summary>
    public string IdEntBellemex { get; set; }

    /// <summary>
    /// Code de l'anomalie.
    /// </summary>
    public int CodeAnomalie { get; set; }

    /// <summary>
    /// Détails de l'anomalie.
    /// </summary>
    public string LibelleAnomalie { get; set; }

    /// <summary>
    /// Date de l'anomalie.
    /// </summary>
    public System.DateTime DtAnomalie { get; set; }

    /// <summary>
    /// Statut.
    /// </summary>
    public char Statut { get; set; }
}
