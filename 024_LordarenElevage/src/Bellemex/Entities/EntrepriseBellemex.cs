/*
 * Maps a dynamic ENTERPRISE row to a company entity. PopulateFromDb copies the code, active flag,
 * holder number, SIREN and Numagrin columns into publicly read-only properties, then returns the
 * strong id built from EntId.
 */
using GallaTor.Domain.Entities;
using Lordaren.Elevage.Bellemex.StrongIds;

namespace Lordaren.Elevage.Bellemex.Entities;

/// <summary>Entreprise BELLEMEX (bellemex.ENTERPRISE).</summary>
public sealed class EntrepriseBellemex : Entity<EntrepriseBellemexId, EntrepriseBellemex>
{
	private EntrepriseBellemex(dynamic model)
	{
		LoadFromDb(model);
	}

	/// <summary>Code de l'entreprise, celui que les tiers portent.</summary>
	public string CodeBellemex { get; private set; }

	public bool EstActif { get; private set; }

	public string NumeroDetenteur { get; private set; }

	public string Siren { get; private set; }

	public string Numagrin { get; private set; }

	/// <summary>
	/// The properties are filled before the id is returned, and their private setters mean only
	/// this class can change them.
	/// </summary>
	protected override EntrepriseBellemexId PopulateFromDb(dynamic poco, string typeName)
	{
		CodeBellemex = poco.EntCodeId;
		EstActif = poco.Actif;
		NumeroDetenteur = poco.EntNumDet;
		Siren = poco.EntSiren;
		Numagrin = poco.EntNumagrin;
		return new EntrepriseBellemexId(poco.EntId);
	}
}
