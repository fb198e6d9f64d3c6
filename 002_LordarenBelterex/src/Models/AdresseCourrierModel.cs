/*
 * Holds a mail address row for one herd. It inherits the CpCheptel and Cheptel key from
 * PaysCheptelModelKey and adds name, phone, address and end-date fields.
 */
using GallaTor.Domain.Models;

namespace Lordaren.Belterex.Models;

public class AdresseCourrierModel : PaysCheptelModelKey, IModel
{
    public string Civil { get; set; } = null!;
    public string Nom { get; set; } = null!;
    public string Tel1 { get; set; } = null!;
    public string Tel2 { get; set; } = null!;
    public string Fax { get; set; } = null!;
    public string Adresse { get; set; } = null!;
    public string Adresse2 { get; set; } = null!;
    public string CPostal { get; set; } = null!;
    public string Commune { get; set; } = null!;
    /// <summary>
    /// Not nullable here, so an unset TDFin reads as DateTime.MinValue.
    /// </summary>
    public DateTime TDFin { get; set; }
    public string Departement { get; set; } = null!;
    public bool AdrSpec { get; set; }
}
