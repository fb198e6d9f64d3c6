/*
 * Turns one database row describing an anomaly between a cheptel and BELLEMEX into a read-only
 * entity. The private constructor hands the dynamic row to LoadFromDb. PopulateFromDb then copies
 * the columns into the properties and returns the key.
 */
using GallaTor.Domain.Entities;
using Lordaren.Core;
using Lordaren.Core.StrongIds;
using Lordaren.Elevage.Bellemex.StrongIds;
using Lordaren.Elevage.Ipg.StrongIds;
using Lordaren.ReloadProcess.Bellemex;

namespace Lordaren.Elevage.Ipg.Entities;

/// <summary>Anomalie relevée entre un cheptel et BELLEMEX (ipg.ANO_CHEP_BELLEMEX).</summary>
public sealed class AnoChepBellemex : Entity<AnoChepBellemexId, AnoChepBellemex>
{
	private AnoChepBellemex(dynamic model)
	{
		LoadFromDb(model);
	}

	/// <summary>Entreprise BELLEMEX en cause, null s'il n'y en a pas.</summary>
	public EntrepriseBellemexId EntrepriseId { get; private set; }

	public TiersBellemexCheckResultType CodeAnomalie { get; private set; }

	public string LibelleAnomalie { get; private set; }

	public DateTime DateAnomalie { get; private set; }

	public char Statut { get; private set; }

	protected override AnoChepBellemexId PopulateFromDb(dynamic poco, string typeName)
	{
		string idEntBellemex = poco.IdEntBellemex;
		// A null column gives a null id, not an id that wraps null.
		EntrepriseId = idEntBellemex is null ? null : new EntrepriseBellemexId(idEntBellemex);
		CodeAnomalie = (TiersBellemexCheckResultType)poco.CodeAnomalie;
		LibelleAnomalie = poco.LibelleAnomalie;
		DateAnomalie = poco.DtAnomalie;
		// Statut is rendered with ToString and then passed to char.Parse, so the column must
		// render as exactly one character; otherwise char.Parse throws FormatException.
		Statut = char.Parse(poco.Statut.ToString());
		// The key is typed Cheptel, uses CodeEntBellemex as the BELLEMEX code, an empty holder
		// number and the default date. Synchro is cast to byte, so 1 gives indicator 1.
		return new AnoChepBellemexId(new TiersId(poco.Cheptel, TypologieTiers.Cheptel, poco.CodeEntBellemex, string.Empty), (byte)poco.Synchro);
	}
}
