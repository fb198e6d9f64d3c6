/*
 * Holds one holder's row as DetenteursRepository reads it from belterex.DETENTEUR. The key comes
 * from PaysDetenteurModelKey, and the class adds name, address, phone, email and registration
 * fields.
 */
using GallaTor.Domain.Models;

namespace Lordaren.Belterex.Models;

public class DetenteurModel : PaysDetenteurModelKey, IModel
{
    /// <summary>
    /// Strings use null! only to satisfy nullable checks; they stay null until set.
    /// </summary>
    public string Civil { get; set; } = null!;
    public string Nom { get; set; } = null!;
    public string Adresse { get; set; } = null!;
    public string Adresse2 { get; set; } = null!;
    public string CPostal { get; set; } = null!;
    public string Commune { get; set; } = null!;
    public string Tel1 { get; set; } = null!;
    public string Tel2 { get; set; } = null!;
    public string Fax { get; set; } = null!;
    public string Courriel { get; set; } = null!;
    public string Siren { get; set; } = null!;
    public string Numagrin { get; set; } = null!;
}
