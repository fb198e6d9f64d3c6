/*
 * Loads the tracking row for a BELLEMEX table's last reload: its date, mode and record count,
 * keyed by the table name.
 */
using GallaTor.Domain.Entities;
using Lordaren.ReloadProcess.Bellemex.StrongIds;

namespace Lordaren.ReloadProcess.Bellemex.Entities;

/// <summary>Dernier rechargement d'une table BELLEMEX (bellemex.SUIVI_MAJ).</summary>
public sealed class SuiviMajBellemex : Entity<SuiviMajBellemexId, SuiviMajBellemex>
{
	private SuiviMajBellemex(dynamic model)
	{
		LoadFromDb(model);
	}

	public DateTimeOffset DateDernierTraitement { get; private set; }

	public ModeRechargementBellemex ModeDernierTraitement { get; private set; }

	public int NbEnrTraites { get; private set; }

	protected override SuiviMajBellemexId PopulateFromDb(dynamic poco, string typeName)
	{
		DateDernierTraitement = poco.DtDernierTraitement;
		// The integer column is cast straight to the enum with no check, so a value with no named
		// member still loads.
		ModeDernierTraitement = (ModeRechargementBellemex)poco.ModeDernierTraitement;
		NbEnrTraites = poco.NbEnrTraites;
		return new SuiviMajBellemexId(poco.TableName);
	}
}
