/*
 * Wraps an accounting row as a data model whose only content is its key, read from IdComptabilite.
 */
using GallaTor.Domain.DataModels;
using Lordaren.Elevage.Ref.StrongIds;

namespace Lordaren.Elevage.Ref.DataModels;

/// <summary>Comptabilité (ref.COMPTABILITE).</summary>
public sealed class Comptabilite : DataModel<ComptabiliteId, Comptabilite>
{
	private Comptabilite(dynamic model) : base(null) => LoadFromDb(model);

	protected override ComptabiliteId PopulateFromDb(dynamic poco, string typeName) => new ComptabiliteId(poco.IdComptabilite);
}
