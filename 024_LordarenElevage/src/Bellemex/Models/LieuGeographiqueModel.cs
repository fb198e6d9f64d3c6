/*
 * Pairs a geographic place record with its LgId key class. Alongside identifiers, cessation data,
 * notes and status codes with labels, it holds only one address, AdresseJuridique, unlike the
 * company and site models.
 */
using GallaTor.Domain.Models;

namespace Lordaren.Elevage.Bellemex.Models;

public class LieuGeographiqueModel : LieuGeographiqueModelKey, IModel
{
    /// <summary>
    /// LgEntId and LgEtaId are plain nullable strings, not typed ids, so nothing here checks that
    /// they match a company or site.
    /// </summary>
    public string? LgEntId { get; set; }
    public string? LgEtaId { get; set; }
    public string? LgNumId { get; set; }
    public string? LgCodeIdentification { get; set; }
    public string? LgCleRDO { get; set; }
    public string? LgCodeInterne { get; set; }

    public DateTime? LgDateCreat { get; set; }
    public DateTime? LgDateCess { get; set; }
    
    public string? LgMotCess { get; set; }
    public string? MotCessLibelle { get; set; }

    public string? LgNote { get; set; }
    public string? LgNotesVal { get; set; }

    public string? LgTypAct { get; set; }
    public string? TypActLibelle { get; set; }
    public string? LgStatut { get; set; }
    public string? StatutLibelle { get; set; }
    public bool Actif { get; set; }

    public DateTime LgCrDt { get; set; }
    public string? LgCreId { get; set; }
    public DateTime LgUpD { get; set; }
    public string? LgModId { get; set; }

    public AdresseModel AdresseJuridique { get; set; }
}

/// <summary>
/// LgId is the only key field; it maps to LieuGeographiqueBellemexId.
/// </summary>
public class LieuGeographiqueModelKey : IModelKey
{
    public string? LgId { get; set; }
}
