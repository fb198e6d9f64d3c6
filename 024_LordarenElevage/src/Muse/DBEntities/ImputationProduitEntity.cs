/*
 * Holds one product imputation row as twelve strings, all declared non-nullable with null!, so
 * each is null until the data layer fills it. It shares CdComptabilite, COETAB and COPROD with the
 * Muse ProduitEntity, and COCOMP with LiquidationEntity and PieceVenteEntity.
 */
namespace Lordaren.Elevage.Muse.DBEntities;

/// <summary>
/// Mappe la vue V_PRD_IMP de Muse
/// </summary>
public sealed class ImputationProduitEntity
{
    public string CdComptabilite { get; set; } = null!;
    public string COETAB { get; set; } = null!;
    public string COPROD { get; set; } = null!;
    public string COCOMP { get; set; } = null!;
    public string ORINTE { get; set; } = null!;
    public string COINTE { get; set; } = null!;
    public string SEINTE { get; set; } = null!;
    public string OREXTE { get; set; } = null!;
    public string COEXTE { get; set; } = null!;
    public string SEEXTE { get; set; } = null!;
    public string COGEIN { get; set; } = null!;
    public string COGEEX { get; set; } = null!;
}
