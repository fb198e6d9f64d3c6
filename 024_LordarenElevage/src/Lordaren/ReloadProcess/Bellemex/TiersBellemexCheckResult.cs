using Lordaren.Core.StrongIds;
using Lordaren.Elevage.Bellemex.Entities;

namespace Lordaren.ReloadProcess.Bellemex;

/// <summary>Résultat du contrôle d'un tiers par rapport à BELLEMEX.</summary>
public sealed class TiersBellemexCheckResult
{
	public TiersBellemexCheckResult(TiersId tiersId)
	{
		TiersId = tiersId;
	}

	public TiersId TiersId { get; }

	public TiersBellemexCheckResultType Result { get; set; }

	public string UserMessage { get; set; }

	/// <summary>Entreprise BELLEMEX rattachée au tiers, null si aucune n'a été trouvée.</summary>
	public EntrepriseBellemex Entreprise { get; set; }
}
