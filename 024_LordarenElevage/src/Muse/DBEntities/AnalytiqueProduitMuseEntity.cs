/*
 * Holds one product analytic row as six non-nullable strings set to null!. It starts with the same
 * CdComptabilite, COETAB and COPROD columns as the Muse ProduitEntity.
 */
namespace Lordaren.Elevage.Muse.DBEntities;

/// <summary>
/// Mappe la vue V_PRD_ANA de Muse
/// </summary>
public sealed class AnalytiqueProduitMuseEntity
{
    public string CdComptabilite { get; set; } = null!;
    public string COETAB { get; set; } = null!;
    public string COPROD { get; set; } = null!;
    public string SEANAL { get; set; } = null!;
    public string PRANAL { get; set; } = null!;
    public string DEANAL { get; set; } = null!;
}
