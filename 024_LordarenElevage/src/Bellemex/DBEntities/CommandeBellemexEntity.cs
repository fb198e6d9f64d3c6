/*
 * Carries one order header row as settable properties, with no logic. Several columns come as a
 * code plus a nullable label, such as OppStatut with StatutLibelle and OppAvoirCommande with
 * AvoirCommandeLibelle, so a row can have the label absent while the code is set.
 */
namespace Lordaren.Elevage.Bellemex.DBEntities;

/// <summary>
/// Représente la table AD_COMM_OCT (Header Commandes)
/// </summary>
public sealed class CommandeBellemexEntity
{
    public string OppId { get; set; } = null!;
    public string OppTitle { get; set; } = null!;
    public string? OppActId { get; set; }
    public DateTime? OppDate { get; set; }
    public DateTime? OppDateDevis { get; set; }
    public string? OppCreId { get; set; }
    public string? OppModId { get; set; }
    public DateTime OppCrDt { get; set; }
    public DateTime OppUpd { get; set; }
    public string OppNumRefCmd { get; set; } = null!;
    public string? OppTechAdrFactTiersId { get; set; }
    public string? OppEntPay { get; set; }
    public string? OppPerPay { get; set; }
    /// <summary>
    /// OppPerPayeurId is declared non-nullable, while the other payer columns around it are
    /// nullable.
    /// </summary>
    public string OppPerPayeurId { get; set; } = null!;
    public string? OppTiersPay { get; set; }
    public string? OppEtabPay { get; set; }
    public string? OppEntId { get; set; }
    public string? OppEntFact { get; set; }
    public string? OppPerId { get; set; }
    public string OppEtabBeneficiaireId { get; set; } = null!;
    public string OppLieuGeoBeneficiaireId { get; set; } = null!;
    public string? OppEde { get; set; }
    public string OppLgNumEde { get; set; } = null!;
    public string? OppStatut { get; set; }
    public string? StatutLibelle { get; set; }
    /// <summary>
    /// This is a bool, so an unset value is false.
    /// </summary>
    public bool OppPrelevement { get; set; }
    /// <summary>
    /// This is nullable here, whereas the billing header's BfEnCours is a plain decimal.
    /// </summary>
    public decimal? OppEnCours { get; set; }
    public string? OppValideurId { get; set; }
    public string? OppCleRdo { get; set; }
    /// <summary>
    /// The three amounts are non-nullable decimals and read as 0 when unset.
    /// </summary>
    public decimal OppMontantHT { get; set; }
    public decimal OppMontantTVA { get; set; }
    public decimal OppMontantTTC { get; set; }
    public string OppAvoirCommande { get; set; } = null!;
    public string? AvoirCommandeLibelle { get; set; }
}
