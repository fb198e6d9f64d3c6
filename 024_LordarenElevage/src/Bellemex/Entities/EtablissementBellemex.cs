/*
 * Maps a dynamic LOCATION row to an establishment entity. It copies the code, active flag, SIRET
 * and Numagrit into publicly read-only properties and returns a strong id built from LocId.
 */
using GallaTor.Domain.Entities;
using Lordaren.Elevage.Bellemex.StrongIds;

namespace Lordaren.Elevage.Bellemex.Entities;

/// <summary>Établissement BELLEMEX (bellemex.LOCATION).</summary>
public sealed class EtablissementBellemex : Entity<EtablissementBellemexId, EtablissementBellemex>
{
	private EtablissementBellemex(dynamic model)
	{
		LoadFromDb(model);
	}

	/// <summary>Code de l'établissement.</summary>
	public string EtablissementId { get; private set; }

	public bool EstActif { get; private set; }

	public string Siret { get; private set; }

	public string Numagrit { get; private set; }

	protected override EtablissementBellemexId PopulateFromDb(dynamic poco, string typeName)
	{
		// EtablissementId holds the LocEtabId code, which is not the entity's identifier; that
		// identifier comes from LocId.
		EtablissementId = poco.LocEtabId;
		EstActif = poco.Actif;
		Siret = poco.LocSiret;
		Numagrit = poco.LocNumagrit;
		return new EtablissementBellemexId(poco.LocId);
	}
}
