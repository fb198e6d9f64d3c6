using GallaTor.Domain.Models;

namespace Lordaren.Core.Models;

/// <summary>Colonnes communes aux tables et vues de tiers (cheptels, entreprises BELLEMEX).</summary>
public abstract class BaseTiersModel : TiersModelKey, IModel
{
	public string Denomination { get; set; }

	public string Siren { get; set; }

	public string Numagrin { get; set; }

	public string Siret { get; set; }

	public string Numagrit { get; set; }
}
