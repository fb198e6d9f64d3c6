/*
 * Maps a dynamic database row to an actor entity that carries only its identifier, built from the
 * row's ActId column.
 */
using GallaTor.Domain.Entities;
using Lordaren.Elevage.Bellemex.StrongIds;

namespace Lordaren.Elevage.Bellemex.Entities;

/// <summary>Acteur BELLEMEX (bellemex.ACTOR).</summary>
public sealed class ActeurBellemex : Entity<ActeurBellemexId, ActeurBellemex>
{
	private ActeurBellemex(dynamic model)
	{
		LoadFromDb(model);
	}

	protected override ActeurBellemexId PopulateFromDb(dynamic poco, string typeName) => new ActeurBellemexId(poco.ActId);
}
