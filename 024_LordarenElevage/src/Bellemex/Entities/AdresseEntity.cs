/*
 * Holds one address as flat string fields, keyed by the parent id plus two integer type codes
 * inherited from AdresseEntityKey. Several fields are code/label pairs, such as OctRep with
 * OctRepLibelle, OctTypeVoie, OctCommune, OctPays and OctCodeCedex, so each code and its display
 * text sit side by side.
 */
using GallaTor.Domain.Entities;

namespace Lordaren.Elevage.Bellemex.Entities;

public class AdresseEntity : AdresseEntityKey, IEntity
{
    public string OctDestinataire1 { get; set; } = null!;
    public string OctDestinataire2 { get; set; } = null!;
    public string OctCpltAdr { get; set; } = null!;
    public string OctNumVoie { get; set; } = null!;
    public string OctRep { get; set; } = null!;
    public string OctRepLibelle { get; set; } = null!;
    public string OctTypeVoie { get; set; } = null!;
    public string OctTypeVoieLibelle { get; set; } = null!;
    public string OctIntituleVoie { get; set; } = null!;
    public string OctDistSpec { get; set; } = null!;
    public string OctCodeDepartement { get; set; } = null!;
    public string OctCP { get; set; } = null!;
    public string OctCommuneEtrangere { get; set; } = null!;
    public string OctCommune { get; set; } = null!;
    public string OctCommuneLibelle { get; set; } = null!;
    public string OctInsee { get; set; } = null!;
    public string OctPays { get; set; } = null!;
    public string OctPaysLibelle { get; set; } = null!;
    public string OctCedex { get; set; } = null!;
    public string OctCodeCedex { get; set; } = null!;
    public string OctCodeCedexLibelle { get; set; } = null!;
    public string OctAncienCodeInsee { get; set; } = null!;
    /// <summary>
    /// Adresse and Commune sit beside the detailed Oct fields, but this class does not build them
    /// from those fields, so whoever fills the entity must set them separately.
    /// </summary>
    public string Adresse { get; set; } = null!;
    public string Commune { get; set; } = null!;
}
