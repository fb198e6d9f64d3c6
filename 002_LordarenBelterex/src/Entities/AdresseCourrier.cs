/*
 * Wraps a database row as a mail address entity, keyed by the cheptel's country code and number.
 */
using GallaTor.Domain.Entities;
using Lordaren.Belterex.StrongIds;

namespace Lordaren.Belterex.Entities;

/// <summary>Adresse courrier d'un cheptel (belterex.ADR).</summary>
public sealed class AdresseCourrier : Entity<PaysCheptelId, AdresseCourrier>
{
	private AdresseCourrier(dynamic model)
	{
		LoadFromDb(model);
	}

	/// <summary>
	/// Country comes from CpCheptel, number from Cheptel.
	/// </summary>
	protected override PaysCheptelId PopulateFromDb(dynamic poco, string typeName) => new PaysCheptelId(poco.CpCheptel, poco.Cheptel);
}
