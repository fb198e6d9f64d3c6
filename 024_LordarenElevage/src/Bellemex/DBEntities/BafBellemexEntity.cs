/*
 * Carries one billing header row as plain settable properties, with no logic of its own.
 * Non-nullable strings use the null! initializer, which quiets the compiler but leaves them null
 * until the data layer assigns them.
 */
namespace Lordaren.Elevage.Bellemex.DBEntities;

/// <summary>
/// Représente la table AD_BAF_OCT (Header Bon à facturer)
/// </summary>
public sealed class BafBellemexEntity
{
    public string BfId { get; set; } = null!;
    public string? BfCreId { get; set; }
    public string? BfModId { get; set; }
    /// <summary>
    /// BfCrDt and BfUpd are non-nullable, so an unset value reads as DateTime.MinValue, not null.
    /// </summary>
    public DateTime BfCrDt { get; set; }
    public DateTime BfUpd { get; set; }
    public string BfCodeId { get; set; } = null!;
    public string BfNumCde { get; set; } = null!;
    public DateTime BfDateCrBl { get; set; }
    public string? BfStatutId { get; set; }
    public string? StatutLibelle { get; set; }
    public decimal BfMontantHT { get; set; }
    public decimal BfMontantTTC { get; set; }
    public DateTime? BfDateSaisie { get; set; }
    public DateTime? BfDateMaj { get; set; }
    /// <summary>
    /// These are nullable, unlike BfMontantHT, BfMontantTTC and BfEnCours, which read as 0 when
    /// unset.
    /// </summary>
    public decimal? BfMontantRecette { get; set; }
    public decimal? BfMontantEncaissement { get; set; }
    public decimal BfEnCours { get; set; }
    public int BfNumBaf { get; set; }
    public string? BfEdeP { get; set; }
    public string? BfNumRef { get; set; }
    public string? BfModePmt { get; set; }
    public string? ModePmtLibelle { get; set; }
    public string? BfCodeTpEnt { get; set; }
    public string? BfCodeTpPer { get; set; }
    public string BfTechIdQualiac { get; set; } = null!;
    public decimal? BfMontantAvoir { get; set; }
}
