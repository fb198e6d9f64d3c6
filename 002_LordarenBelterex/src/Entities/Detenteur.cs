/*
 * Wraps a database row as an animal holder entity, keyed by country and holder number.
 */
using GallaTor.Domain.Entities;
using Lordaren.Belterex.StrongIds;

namespace Lordaren.Belterex.Entities;

/// <summary>Détenteur d'animaux (belterex.DETENTEUR).</summary>
public sealed class Detenteur : Entity<PaysDetenteurId, Detenteur>
{
	private Detenteur(dynamic model)
	{
		LoadFromDb(model);
	}

	/// <summary>
	/// Both key parts come from PaysDetenteur and NumDetenteur.
	/// </summary>
	protected override PaysDetenteurId PopulateFromDb(dynamic poco, string typeName) => new PaysDetenteurId(poco.PaysDetenteur, poco.NumDetenteur);
}
