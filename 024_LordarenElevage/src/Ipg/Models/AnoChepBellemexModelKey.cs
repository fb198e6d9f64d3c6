using System;

namespace Lordaren.Elevage.Ipg.Models;

/// <summary>
/// Clé d'identification d'une anomalie de cheptel.
/// </summary>
public class AnoChepBellemexModelKey : GallaTor.Domain.Models.IModelKey
{
    /// <summary>
    /// Numéro du cheptel.
    /// </summary>
    public string Cheptel { get; set; }

    /// <summary>
    /// Code BELLEMEX du tiers.
    /// </summary>
    public string CodeEntBellemex { get; set; }

    /// <summary>
    /// Indicateur de synchronisation.
    /// </summary>
    public Byte Synchro { get; set; }
}
