/*
 * Carries one TpPuHt price for the product in TpProduit over a validity window. The start date is
 * a non-nullable DateTime, while TpDateFinValidite is nullable, so a row may have no end date.
 */
namespace Lordaren.Elevage.Bellemex.DBEntities;

/// <summary>
/// Mappe la vue v_tarif_produit_oct
/// </summary>
public sealed class TarifProduitEntity
{
    public string TpId { get; set; } = null!;
    public string TpProduit { get; set; } = null!;
    public decimal TpPuHt { get; set; }
    public DateTime TpDateDebutValidite { get; set; }
    public DateTime? TpDateFinValidite { get; set; }
    public string? TpCreId { get; set; }
    public DateTime TpCrDt { get; set; }
    public string? TpModId { get; set; }
    public DateTime TpUpD { get; set; }
}
