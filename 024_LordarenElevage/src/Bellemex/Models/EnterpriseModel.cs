/*
 * Groups company identifiers, contact data, legal name, dates, status and audit fields in one
 * record. It then embeds four separate AdresseModel objects, each with its own three-part key.
 */
using GallaTor.Domain.Models;

namespace Lordaren.Elevage.Bellemex.Models;

/// <summary>
/// Company record; the key EntId sits in EnterpriseModelKey so it can be turned into an
/// EntrepriseBellemexId and back.
/// </summary>
public class EnterpriseModel : EnterpriseModelKey, IModel
{
    //Id
    public string? EntCodeId { get; set; }
    public string? EntSiren { get; set; }
    public string? EntNumagrin { get; set; }
    public string? EntNumDet { get; set; }
    public string? EntCleRDO { get; set; }
    public string? EntCodeInt { get; set; }

    //Coordonnées
    public string? EntPhone { get; set; }
    public string? EntFax { get; set; }
    public string? EntMobPrinc { get; set; }
    public string? EntAdrMailPrinc { get; set; }

    //Raison sociale
    public string? EntCorpName { get; set; }
    public string? EntShortCorpName { get; set; }
    public string? EntFormeJur { get; set; }
    public string? EntFormeJurLibelle { get; set; }

    //Dates
    public DateTime? EntDateCreaEnt { get; set; }
    public DateTime? EntDateCessJur { get; set; }
    public DateTime? EntDateCessEco { get; set; }
    /// <summary>
    /// DateCessation is a separate nullable property from EntDateCessJur and EntDateCessEco, and
    /// nothing here derives one from the others.
    /// </summary>
    public DateTime? DateCessation { get; set; }

    //Autre
    public string? EntStatFiche { get; set; }
    public string? EntStatFicheLibelle { get; set; }
    /// <summary>
    /// Actif is a plain bool next to the status code, so it defaults to false and is not computed
    /// from EntStatFiche here.
    /// </summary>
    public bool Actif { get; set; }
    
    //Création / Modification
    public DateTime EntCrDt { get; set; }
    public string? EntCreId { get; set; }
    public DateTime EntUpD { get; set; }
    public string? EntModId { get; set; }

    public string? EntCodeApe { get; set; }
    public string? EntCodeApeLibelle { get; set; }

    /// <summary>
    /// These four properties are non-nullable but have no initializer, so they stay null until
    /// assigned, and readers should not assume an address is present.
    /// </summary>
    public AdresseModel AdresseJuridique { get; set; }
    public AdresseModel AdresseCorrespondance { get; set; }
    public AdresseModel AdresseFacturation { get; set; }
    public AdresseModel AdresseLivraison { get; set; }
}

public class EnterpriseModelKey : IModelKey
{
    public string? EntId { get; set; }
}
