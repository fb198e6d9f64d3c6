/*
 * Holds a subset of EnterpriseModel's company fields on top of BaseTiersModel, rather than
 * following the key-and-IModel pattern used by EnterpriseModel. It carries the same four
 * AdresseModel properties.
 */
using Lordaren.Core.Models;

namespace Lordaren.Elevage.Bellemex.Models;

public class EnterpriseTiersModel : BaseTiersModel
{
    public string? EntCleRDO { get; set; }
    public string? EntCodeInt { get; set; }
    
    public string? EntFormeJur { get; set; }
    public string? EntFormeJurLibelle { get; set; }
    
    public DateTime? EntDateCessJur { get; set; }
    public DateTime? EntDateCessEco { get; set; }
    
    public string? EntStatFiche { get; set; }
    public string? EntStatFicheLibelle { get; set; }
    /// <summary>
    /// This defaults to false when unset.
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
    /// These are non-nullable without an initializer, so each address is null until assigned.
    /// </summary>
    public AdresseModel AdresseJuridique { get; set; }
    public AdresseModel AdresseCorrespondance { get; set; }
    public AdresseModel AdresseFacturation { get; set; }
    public AdresseModel AdresseLivraison { get; set; }
}
