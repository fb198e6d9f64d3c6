/*
 * Wraps an accounting-sync row as a data model keyed by CdComptabilite and CdLogiciel, in that
 * order, so two rows are equal only when both codes match.
 */
using GallaTor.Domain.DataModels;
using Lordaren.Elevage.Ref.StrongIds;

namespace Lordaren.Elevage.Ref.DataModels;

/// <summary>Dernière synchronisation d'une comptabilité avec un logiciel (ref.COMPTABILITE_SYNC).</summary>
public sealed class ComptabiliteSync : DataModel<ComptabiliteSyncId, ComptabiliteSync>
{
	private ComptabiliteSync(dynamic model) : base(null) => LoadFromDb(model);

	protected override ComptabiliteSyncId PopulateFromDb(dynamic poco, string typeName) => new ComptabiliteSyncId(poco.CdComptabilite, poco.CdLogiciel);
}
