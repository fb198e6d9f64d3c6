/*
 * Holds one geographic place keyed by LgId. It links to an enterprise and an establishment only
 * through the LgEntId and LgEtaId strings. Its code/label pairs cover the cessation reason,
 * activity type and status. Unlike the enterprise and location records, it has a single address,
 * AdresseJuridique.
 */
using GallaTor.Domain.Entities;

namespace Lordaren.Elevage.Bellemex.Entities;

public class LieuGeographiqueEntity : LieuGeographiqueEntityKey, IEntity
{
    public string LgEntId { get; set; } = null!;
    public string LgEtaId { get; set; } = null!;
    public string LgNumId { get; set; } = null!;
    public string LgCodeIdentification { get; set; } = null!;
    public string LgCleRDO { get; set; } = null!;
    public string LgCodeInterne { get; set; } = null!;
    public DateTime? LgDateCreat { get; set; }
    public DateTime? LgDateCess { get; set; }
    public string LgMotCess { get; set; } = null!;
    /// <summary>
    /// The labels MotCessLibelle, TypActLibelle and StatutLibelle drop the Lg prefix, and nothing
    /// here keeps them consistent with their codes.
    /// </summary>
    public string MotCessLibelle { get; set; } = null!;
    public string LgNote { get; set; } = null!;
    public string LgNotesVal { get; set; } = null!;
    public string LgTypAct { get; set; } = null!;
    public string TypActLibelle { get; set; } = null!;
    public string LgStatut { get; set; } = null!;
    public string StatutLibelle { get; set; } = null!;
    public bool Actif { get; set; }
    public DateTime LgCrDt { get; set; }
    public string LgCreId { get; set; } = null!;
    public DateTime LgUpD { get; set; }
    public string LgModId { get; set; } = null!;
    public AdresseEntity AdresseJuridique { get; set; } = null!;
}
