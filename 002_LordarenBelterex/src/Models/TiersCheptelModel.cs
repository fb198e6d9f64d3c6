/*
 * Extends BaseTiersModel with two address properties, both of type AdresseCourrierModel.
 */
using Lordaren.Core.Models;

namespace Lordaren.Belterex.Models;

public class TiersCheptelModel : BaseTiersModel
{
    public AdresseCourrierModel AdresseCourrier { get; set; } = null!;
    
    public AdresseCourrierModel AdresseFacturation { get; set; } = null!;
}
