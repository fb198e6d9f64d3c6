/*
 * Holds one location record keyed by LocId and linked to its enterprise and establishment through
 * the LocEntId and LocEtabId strings. Each coded field, such as establishment type, category,
 * activity code, cessation reason and status, is paired with a label field. It also keeps contact
 * data, notes, and legal and correspondence addresses. Creation and cessation dates are nullable,
 * while the audit dates LocCrDt and LocUpd are not.
 */
using GallaTor.Domain.Entities;

namespace Lordaren.Elevage.Bellemex.Entities;

public class LocationEntity : LocationEntityKey, IEntity
{
    public string LocEntId { get; set; } = null!;
    public string LocEtabId { get; set; } = null!;
    public string LocSiret { get; set; } = null!;
    public string LocNumagrit { get; set; } = null!;
    public string LocCodeInterne { get; set; } = null!;
    public string LocCleRDO { get; set; } = null!;
    public string LocTypeEtablissement { get; set; } = null!;
    public string TypeEtablissementLibelle { get; set; } = null!;
    public string LocCateg { get; set; } = null!;
    public string CategLibelle { get; set; } = null!;
    public string LocApet { get; set; } = null!;
    public string ApetLibelle { get; set; } = null!;
    public DateTime? LocDateCreationEtab { get; set; }
    public DateTime? LocDateCessation { get; set; }
    public string LocMotifCessation { get; set; } = null!;
    public string MotifCessationLibelle { get; set; } = null!;
    public string LocStatut { get; set; } = null!;
    public string StatutLibelle { get; set; } = null!;
    /// <summary>
    /// Actif is stored on its own, and this class does not derive it from LocDateCessation or
    /// LocStatut.
    /// </summary>
    public bool Actif { get; set; }
    public string LocNotes { get; set; } = null!;
    public string LocNotesVal { get; set; } = null!;
    public string LocName { get; set; } = null!;
    public string LocPhone { get; set; } = null!;
    public string LocMobile { get; set; } = null!;
    public string LocFax { get; set; } = null!;
    public string LocEmail { get; set; } = null!;
    public DateTime LocCrDt { get; set; }
    public string LocCreId { get; set; } = null!;
    public DateTime LocUpd { get; set; }
    public string LocModId { get; set; } = null!;
    public AdresseEntity AdresseJuridique { get; set; } = null!;
    public AdresseEntity AdresseCorrespondance { get; set; } = null!;
}
