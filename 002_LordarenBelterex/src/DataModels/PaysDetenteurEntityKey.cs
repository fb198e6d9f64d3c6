using GallaTor.Domain.Entities;

namespace Lordaren.Belterex.DataModels;

/// <summary>
///     Clé de modèle de données représentant une entité identifiée par un code pays et un numéro de détenteur belterex.
/// </summary>
public class PaysDetenteurEntityKey : IEntityKey {
    /// <summary>
    ///     Code pays du détenteur
    /// </summary>
    public required string PaysDetenteur { get; set; }

    /// <summary>
    ///     Numéro de détenteur
    /// </summary>
    public required string NumDetenteur { get; set; }
}
