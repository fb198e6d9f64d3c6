/*
 * Maps a dynamic address row to an entity identified by its parent id, its owning table and its
 * usage.
 */
using GallaTor.Domain.Entities;
using Lordaren.Elevage.Bellemex.StrongIds;

namespace Lordaren.Elevage.Bellemex.Entities;

/// <summary>Adresse BELLEMEX (bellemex.ADRESSE).</summary>
public sealed class AdresseBellemex : Entity<AdresseBellemexId, AdresseBellemex>
{
	private AdresseBellemex(dynamic model)
	{
		LoadFromDb(model);
	}

	/// <summary>
	/// The integer columns are cast to enums, so TypeTable 2 with TypeAdresse 3 gives Location and
	/// Facturation.
	/// </summary>
	protected override AdresseBellemexId PopulateFromDb(dynamic poco, string typeName) =>
		new AdresseBellemexId(poco.OctParentId, (BellemexTableType)poco.TypeTable, (BellemexAdresseType)poco.TypeAdresse);
}
