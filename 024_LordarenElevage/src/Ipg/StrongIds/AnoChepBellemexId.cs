using Lordaren.Core.StrongIds;

namespace Lordaren.Elevage.Ipg.StrongIds;

/// <summary>Identifiant d'une anomalie entre un cheptel et BELLEMEX : le tiers et l'indicateur de synchronisation.</summary>
public sealed record AnoChepBellemexId(TiersId Tiers, byte IndicateurSynchronisation)
{
	public string Cheptel => Tiers.Numero;

	public string CodeBellemex => Tiers.CodeBellemex;
}
