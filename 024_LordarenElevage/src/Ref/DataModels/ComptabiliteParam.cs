/*
 * Wraps an accounting-parameter row as a data model whose only content is its integer key, read
 * from IdParamCompta.
 */
using GallaTor.Domain.DataModels;
using Lordaren.Elevage.Ref.StrongIds;

namespace Lordaren.Elevage.Ref.DataModels;

/// <summary>Paramètre d'une comptabilité (ref.COMPTABILITE_PARAM).</summary>
public sealed class ComptabiliteParam : DataModel<ComptabiliteParamId, ComptabiliteParam>
{
	private ComptabiliteParam(dynamic model) : base(null) => LoadFromDb(model);

	protected override ComptabiliteParamId PopulateFromDb(dynamic poco, string typeName) => new ComptabiliteParamId(poco.IdParamCompta);
}
