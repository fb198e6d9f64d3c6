using GallaTor.Domain.Entities;

namespace Lordaren.Belterex.DataModels;

/// <summary>
///     Clé de modèle de données représentant une entité identifiée par un code pays et un numéro de cheptel belterex.
/// </summary>
public class PaysCheptelEntityKey : IEntityKey {
    /// <summary>
    ///     Code pays du cheptel
    /// </summary>
    public required string CpCheptel { get; set; }

    /// <summary>
    ///     Numéro de cheptel
    /// </summary>
    public required string Cheptel { get; set; }
}
