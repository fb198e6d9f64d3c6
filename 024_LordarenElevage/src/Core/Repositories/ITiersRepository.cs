using Lordaren.Core;
using Lordaren.Core.Entities;
using Lordaren.Core.StrongIds;

namespace Lordaren.Elevage.Core.Repositories;

/// <summary>Accès aux fiches des tiers.</summary>
public interface ITiersRepository
{
	/// <summary>La fiche la plus récente du tiers, null s'il n'en a pas.</summary>
	Task<Tiers> GetDernierByIdAsync(TiersId id);

	Task<Tiers> GetDernierByIdAsync(string numTiers, TypologieTiers typeTiers);

	Task<Tiers> GetDernierByCodeBellemexAsync(string codeBellemex);
}
