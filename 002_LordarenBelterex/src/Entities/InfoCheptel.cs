/*
 * Wraps a database row as cheptel information, keyed by country and cheptel number like the mail
 * address.
 */
using GallaTor.Domain.Entities;
using Lordaren.Belterex.StrongIds;

namespace Lordaren.Belterex.Entities;

/// <summary>Informations sur un cheptel (belterex.CHS).</summary>
public sealed class InfoCheptel : Entity<PaysCheptelId, InfoCheptel>
{
	private InfoCheptel(dynamic model)
	{
		LoadFromDb(model);
	}

	/// <summary>
	/// Country comes from CpCheptel, number from Cheptel.
	/// </summary>
	protected override PaysCheptelId PopulateFromDb(dynamic poco, string typeName) => new PaysCheptelId(poco.CpCheptel, poco.Cheptel);
}
