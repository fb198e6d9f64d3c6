/*
 * Maps a dynamic company-as-tiers row to an entity identified by four of its columns.
 */
using GallaTor.Domain.Entities;
using Lordaren.Elevage.Bellemex.StrongIds;

namespace Lordaren.Elevage.Bellemex.Entities;

/// <summary>Entreprise BELLEMEX vue comme un tiers (bellemex.V_ENTERPRISE_As_Tiers).</summary>
public sealed class EntrepriseTiers : Entity<EntrepriseTiersId, EntrepriseTiers>
{
	private EntrepriseTiers(dynamic model)
	{
		LoadFromDb(model);
	}

	/// <summary>
	/// Record equality covers all four values, so the same NumeroTiers with a different
	/// DtDebActivite gives a distinct id.
	/// </summary>
	protected override EntrepriseTiersId PopulateFromDb(dynamic poco, string typeName) =>
		new EntrepriseTiersId(poco.NumeroTiers, poco.CodeBellemex, poco.NumDetenteur, poco.DtDebActivite);
}
