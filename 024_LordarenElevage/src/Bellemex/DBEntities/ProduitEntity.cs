/*
 * Carries one product row from the view as settable properties. Codes such as PrdStatut, PrdTheme
 * and PrdTypologieId each sit next to a nullable label property. The non-nullable strings use
 * null!, so they are null until assigned.
 */
namespace Lordaren.Elevage.Bellemex.DBEntities;

/// <summary>
/// Mappe la vue V_PRD_OCT (v_prd_oct) de Sirh
/// </summary>
public sealed class ProduitEntity
{
    public string PrdId { get; set; } = null!;
    public string PrdName { get; set; } = null!;
    public string? PrdIdentifiantTechnique { get; set; }
    public string? PrdCodeProduit { get; set; }
    /// <summary>
    /// This is nullable, so a product row can carry no price at all.
    /// </summary>
    public decimal? PrdPrice { get; set; }
    /// <summary>
    /// PrdInactif is an int? rather than a bool, so callers compare it to a number, and null is a
    /// separate case from any number.
    /// </summary>
    public int? PrdInactif { get; set; }
    public string PrdDesignationCourte { get; set; } = null!;
    public string? PrdDescriptif { get; set; }
    public DateTime? PrdDateDebutValidite { get; set; }
    public DateTime? PrdDateFinValidite { get; set; }
    public DateTime? PrdDateLimite { get; set; }
    public string? PrdCodeTvaId { get; set; }
    public string? CodeTvaLibelle { get; set; }
    /// <summary>
    /// These are also int?, so a null is distinct from 0.
    /// </summary>
    public int? PrdChampTva { get; set; }
    public int? PrdChampTvaExonere { get; set; }
    public string PrdTypologieId { get; set; } = null!;
    public string? TypologieLibelle { get; set; }
    public string PrdStatut { get; set; } = null!;
    public string? StatutLibelle { get; set; }
    public int? PrdSynchroBus { get; set; }
    public string? PrdCreId { get; set; }
    public string? PrdModId { get; set; }
    public DateTime PrdCrDt { get; set; }
    public DateTime PrdUpD { get; set; }
    public string PrdTheme { get; set; } = null!;
    public string? ThemeLibelle { get; set; }
    public string PrdSousTheme { get; set; } = null!;
    public string? SousThemeLibelle { get; set; }
    public string PrdCodeExterne { get; set; } = null!;
    public string? CompteAnalytique { get; set; }
}
