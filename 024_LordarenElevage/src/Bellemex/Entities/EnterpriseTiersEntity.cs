/*
 * Carries enterprise fields on top of BaseTiersEntity instead of EnterpriseEntityKey and IEntity.
 * It repeats EnterpriseEntity's legal form, status, cessation, audit, activity-code and address
 * properties. It declares no EntId, EntSiren, EntPhone, EntCorpName or DateCessation of its own.
 */
using Lordaren.Core.DataModels;

namespace Lordaren.Elevage.Bellemex.Entities;

public class EnterpriseTiersEntity : BaseTiersEntity
{
    public string EntCleRDO { get; set; } = null!;
    public string EntCodeInt { get; set; } = null!;
    public string EntFormeJur { get; set; } = null!;
    public string EntFormeJurLibelle { get; set; } = null!;
    public DateTime? EntDateCessJur { get; set; }
    public DateTime? EntDateCessEco { get; set; }
    public string EntStatFiche { get; set; } = null!;
    public string EntStatFicheLibelle { get; set; } = null!;
    public bool Actif { get; set; }
    public DateTime EntCrDt { get; set; }
    public string EntCreId { get; set; } = null!;
    public DateTime EntUpD { get; set; }
    public string EntModId { get; set; } = null!;
    public string EntCodeApe { get; set; } = null!;
    public string EntCodeApeLibelle { get; set; } = null!;
    /// <summary>
    /// The addresses reuse AdresseEntity, so they can be assigned straight from an EnterpriseEntity
    /// without conversion.
    /// </summary>
    public AdresseEntity AdresseJuridique { get; set; } = null!;
    public AdresseEntity AdresseCorrespondance { get; set; } = null!;
    public AdresseEntity AdresseFacturation { get; set; } = null!;
    public AdresseEntity AdresseLivraison { get; set; } = null!;
}
