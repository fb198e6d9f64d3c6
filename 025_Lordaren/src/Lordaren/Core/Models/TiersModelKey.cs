using GallaTor.Domain.Models;

namespace Lordaren.Core.Models;

/// <summary>Clé d'un tiers dans les tables et vues de tiers.</summary>
public class TiersModelKey : IModelKey
{
	public int TypeTiers { get; set; }

	public string NumeroTiers { get; set; }

	public string CodeBellemex { get; set; }

	public string NumDetenteur { get; set; }

	public DateTime DtDebActivite { get; set; }
}
