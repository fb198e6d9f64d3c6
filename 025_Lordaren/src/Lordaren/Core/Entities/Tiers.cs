/*
 * Loads a tiers row into an entity whose key carries its identity. PopulateFromDb copies the name
 * and the SIREN, NUMAGRIN, SIRET and NUMAGRIT numbers, then builds the TiersId from the number,
 * type, code, holder number and activity start date.
 */
using GallaTor.Domain.Entities;
using Lordaren.Core.StrongIds;

namespace Lordaren.Core.Entities;

/// <summary>Fiche d'un tiers (dbo.TIERS) : son identité et ses numéros d'entreprise et d'établissement.</summary>
public sealed class Tiers : Entity<TiersId, Tiers>
{
	private Tiers(dynamic model)
	{
		LoadFromDb(model);
	}

	public string Denomination { get; private set; }

	/// <summary>
	/// These two values are read from the key, so they change only with Id.
	/// </summary>
	public string CodeBellemex => Id.CodeBellemex;

	public string NumeroDetenteur => Id.NumeroDetenteur;

	public string Siren { get; private set; }

	public string Numagrin { get; private set; }

	public string Siret { get; private set; }

	public string Numagrit { get; private set; }

	protected override TiersId PopulateFromDb(dynamic poco, string typeName)
	{
		Denomination = poco.Denomination;
		Siren = poco.Siren;
		Numagrin = poco.Numagrin;
		Siret = poco.Siret;
		Numagrit = poco.Numagrit;
		// TypeTiers is cast to TypologieTiers without a range check.
		return new TiersId(poco.NumeroTiers, (TypologieTiers)poco.TypeTiers, poco.CodeBellemex, poco.NumDetenteur, poco.DtDebActivite);
	}
}
