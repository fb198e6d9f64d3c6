/*
 * Site record combining identifiers, category and activity codes with their labels, cessation
 * data, notes, contact details and audit fields. It also holds two AdresseModel objects,
 * AdresseJuridique and AdresseCorrespondance.
 */
using GallaTor.Domain.Models;

namespace Lordaren.Elevage.Bellemex.Models;

/// <summary>
/// Site record belonging to the company in LocEntId; its key LocId maps to EtablissementBellemexId.
/// </summary>
public class LocationModel : LocationModelKey, IModel
{
    public string? LocEntId { get; set; }
    /// <summary>
    /// LocEtabId is a separate nullable string from the key LocId, and the mapping profile builds
    /// EtablissementBellemexId from LocId alone.
    /// </summary>
    public string? LocEtabId { get; set; }
    public string? LocSiret { get; set; }
    public string? LocNumagrit { get; set; }
    public string? LocCodeInterne { get; set; }
    public string? LocCleRDO { get; set; }
    
    public string? LocTypeEtablissement { get; set; }
    public string? TypeEtablissementLibelle { get; set; }
    public string? LocCateg { get; set; }
    public string? CategLibelle { get; set; }
    public string? LocApet { get; set; }
    public string? ApetLibelle { get; set; }
    
    public DateTime? LocDateCreationEtab { get; set; }
    public DateTime? LocDateCessation { get; set; }
    public string? LocMotifCessation { get; set; }
    public string? MotifCessationLibelle { get; set; }
    public string? LocStatut { get; set; }
    public string? StatutLibelle { get; set; }
    /// <summary>
    /// This is a bool, so it is false when unset, and it is not derived from LocStatut here.
    /// </summary>
    public bool Actif { get; set; }
    
    public string? LocNotes { get; set; }
    public string? LocNotesVal { get; set; }

    public string? LocName { get; set; }
    public string? LocPhone { get; set; }
    public string? LocMobile { get; set; }
    public string? LocFax { get; set; }
    public string? LocEmail { get; set; }

    /// <summary>
    /// Creation and update dates are non-nullable and read as DateTime.MinValue when unset.
    /// </summary>
    public DateTime LocCrDt { get; set; }
    public string? LocCreId { get; set; }
    public DateTime LocUpd { get; set; }
    public string? LocModId { get; set; }
    
    /// <summary>
    /// These have no initializer, so both addresses stay null until assigned.
    /// </summary>
    public AdresseModel AdresseJuridique { get; set; }
    public AdresseModel AdresseCorrespondance { get; set; }
}

public class LocationModelKey : IModelKey
{
    public string? LocId { get; set; }
}
