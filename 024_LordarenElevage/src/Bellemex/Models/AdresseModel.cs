/*
 * AdresseModel adds address fields to AdresseModelKey, whose key is made of three properties
 * rather than a single id. Many code properties have a companion label, such as OctPays with
 * OctPaysLibelle and OctTypeVoie with OctTypeVoieLibelle.
 */
using GallaTor.Domain.Models;

namespace Lordaren.Elevage.Bellemex.Models;

public class AdresseModel : AdresseModelKey, IModel
{
    public string? OctDestinataire1 { get; set; }
    public string? OctDestinataire2 { get; set; }
    public string? OctCpltAdr { get; set; }
    public string? OctNumVoie { get; set; }
    public string? OctRep { get; set; }
    public string? OctRepLibelle { get; set; }
    public string? OctTypeVoie { get; set; }
    public string? OctTypeVoieLibelle { get; set; }
    public string? OctIntituleVoie { get; set; }
    public string? OctDistSpec { get; set; }
    public string? OctCodeDepartement { get; set; }
    public string? OctCP { get; set; }
    public string? OctCommuneEtrangere { get; set; }
    public string? OctCommune { get; set; }
    public string? OctCommuneLibelle { get; set; }
    public string? OctInsee { get; set; }
    public string? OctPays { get; set; }
    public string? OctPaysLibelle { get; set; }
    public string? OctCedex { get; set; }
    public string? OctCodeCedex { get; set; }
    public string? OctCodeCedexLibelle { get; set; }
    public string? OctAncienCodeInsee { get; set; }
    public string? Adresse { get; set; }
    public string? Commune { get; set; }
}

public class AdresseModelKey : IModelKey
{
    public string? OctParentId { get; set; }
    /// <summary>
    /// TypeTable and TypeAdresse are ints, so an unset key holds 0 in both, and only OctParentId
    /// can be null.
    /// </summary>
    public int TypeTable { get; set; }
    public int TypeAdresse { get; set; }
}
