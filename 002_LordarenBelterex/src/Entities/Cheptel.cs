using GallaTor.Domain.Entities;
using Lordaren.Belterex.StrongIds;

namespace Lordaren.Belterex.Entities;

/// <summary>
/// Cheptel vu comme un tiers (belterex.V_CheptelAsTiers_DernierDet), avec son adresse courrier, son dernier détenteur
/// et ses informations, que le dépôt joint à la ligne (null quand il n'y en a pas).
/// </summary>
public sealed class Cheptel : Entity<TiersCheptelId, Cheptel>
{
	private Cheptel(dynamic model)
	{
		LoadFromDb(model);
	}

	public AdresseCourrier AdresseCourrier { get; private set; }

	public Detenteur Detenteur { get; private set; }

	public InfoCheptel InfoCheptel { get; private set; }

	protected override TiersCheptelId PopulateFromDb(dynamic poco, string typeName)
	{
		AdresseCourrier = Part<AdresseCourrier>(poco.AdresseCourrier);
		Detenteur = Part<Detenteur>(poco.Detenteur);
		InfoCheptel = Part<InfoCheptel>(poco.InfoCheptel);
		return new TiersCheptelId("FR", poco.NumeroTiers, poco.CodeBellemex, poco.NumDetenteur, poco.DtDebActivite);
	}

	private static T Part<T>(object row) where T : class =>
		row is null ? null : (T)Activator.CreateInstance(typeof(T), System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic, null, new[] { row }, null);
}
