/*
 * Holds one enterprise record with its EntId key inherited from EnterpriseEntityKey, identifier
 * and contact strings, code/label pairs, lifecycle dates and four embedded addresses. The
 * cessation and creation dates are nullable, but the audit dates EntCrDt and EntUpD are not, so an
 * unset audit date reads as DateTime.MinValue rather than null.
 */
using GallaTor.Domain.Entities;

namespace Lordaren.Elevage.Bellemex.Entities;

public class EnterpriseEntity : EnterpriseEntityKey, IEntity
{
    public string EntCodeId { get; set; } = null!;
    public string EntSiren { get; set; } = null!;
    public string EntNumagrin { get; set; } = null!;
    public string EntNumDet { get; set; } = null!;
    public string EntCleRDO { get; set; } = null!;
    public string EntCodeInt { get; set; } = null!;
    public string EntPhone { get; set; } = null!;
    public string EntFax { get; set; } = null!;
    public string EntMobPrinc { get; set; } = null!;
    public string EntAdrMailPrinc { get; set; } = null!;
    public string EntCorpName { get; set; } = null!;
    public string EntShortCorpName { get; set; } = null!;
    public string EntFormeJur { get; set; } = null!;
    public string EntFormeJurLibelle { get; set; } = null!;
    public DateTime? EntDateCreaEnt { get; set; }
    public DateTime? EntDateCessJur { get; set; }
    public DateTime? EntDateCessEco { get; set; }
    /// <summary>
    /// DateCessation sits beside EntDateCessJur and EntDateCessEco, and Actif beside all three, but
    /// this class computes no link among them.
    /// </summary>
    public DateTime? DateCessation { get; set; }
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
    /// Each address is a full AdresseEntity object; because null! only quiets warnings, an address
    /// that was never set stays null at runtime.
    /// </summary>
    public AdresseEntity AdresseJuridique { get; set; } = null!;
    public AdresseEntity AdresseCorrespondance { get; set; } = null!;
    public AdresseEntity AdresseFacturation { get; set; } = null!;
    public AdresseEntity AdresseLivraison { get; set; } = null!;
}
