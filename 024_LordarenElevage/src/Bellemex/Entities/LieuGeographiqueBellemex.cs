using GallaTor.Domain.Entities;
using Lordaren.Elevage.Bellemex.StrongIds;

namespace Lordaren.Elevage.Bellemex.Entities;

/// <summary>Lieu géographique BELLEMEX (bellemex.LIEUGEOGRAPHIQUE), rattaché à un établissement et à une entreprise.</summary>
public sealed class LieuGeographiqueBellemex : Entity<LieuGeographiqueBellemexId, LieuGeographiqueBellemex>
{
	private LieuGeographiqueBellemex(dynamic model)
	{
		LoadFromDb(model);
	}

	/// <summary>Numéro du lieu, précédé du code pays (ex. "FR67123456").</summary>
	public string Numero { get; private set; }

	public bool EstActif { get; private set; }

	public EtablissementBellemexId EtablissementId { get; private set; }

	public EntrepriseBellemexId EntrepriseId { get; private set; }

	protected override LieuGeographiqueBellemexId PopulateFromDb(dynamic poco, string typeName)
	{
		Numero = poco.LgNumId;
		EstActif = poco.Actif;
		EtablissementId = new EtablissementBellemexId(poco.LgEtaId);
		EntrepriseId = new EntrepriseBellemexId(poco.LgEntId);
		return new LieuGeographiqueBellemexId(poco.LgId);
	}
}
