/*
 * All tests share one static AutoMapper configuration. It is built from every profile in two
 * assemblies. The tests check that the configuration is valid, that one map goes in a single
 * direction only, and that key models convert to strongly typed ids and back without losing
 * fields.
 */
using AutoMapper;
using Lordaren.Belterex.Mappings;
using Lordaren.Belterex.StrongIds;
using Lordaren.Core;
using Lordaren.Core.Models;
using Lordaren.Core.StrongIds;
using Lordaren.Elevage.Ipg.Mappings;
using Lordaren.Elevage.Ipg.Models;
using Lordaren.Elevage.Ipg.StrongIds;
using Lordaren.ReloadProcess.Bellemex.Entities;
using Lordaren.ReloadProcess.Bellemex.Models;

namespace Lordaren.Tests;

/// <summary>The strongly typed identifiers and the AutoMapper profiles of the C# library code of 002 and 024.</summary>
public class DomainMappingTests
{
	static readonly MapperConfiguration Configuration = new(cfg =>
	{
		// AddMaps scans each whole assembly, so it registers all of the profiles in it, not only
		// the two types named here.
		cfg.AddMaps(typeof(PaysCheptelModelKeyProfile).Assembly, typeof(AnoChepBellemexModelKeyProfile).Assembly);
	});

	[Fact]
	public void Profiles_AreValid()
	{
		Configuration.AssertConfigurationIsValid();
	}

	[Fact]
	public void ReverseProfile_DeclaresNoReadingMap()
	{
		// Only the map from entity to model exists, so FindTypeMapFor returns null for the
		// model-to-entity direction.
		Assert.Null(Configuration.FindTypeMapFor<SuiviMajBellemexModel, SuiviMajBellemex>());
		Assert.NotNull(Configuration.FindTypeMapFor<SuiviMajBellemex, SuiviMajBellemexModel>());
	}

	[Fact]
	public void TiersModelKey_RoundTripsThroughTiersCheptelId()
	{
		IMapper mapper = Configuration.CreateMapper();
		var key = new TiersModelKey { TypeTiers = 1, NumeroTiers = "67123456", CodeBellemex = "E0001", NumDetenteur = "67999", DtDebActivite = new DateTime(2020, 1, 1) };

		var id = mapper.Map<TiersCheptelId>(key);
		var back = mapper.Map<TiersModelKey>(id);

		// The id gets the country code "FR" although the key has none, and TypeTiers 1 becomes
		// TypologieTiers.Cheptel.
		Assert.Equal(("FR", "E0001", "67999", TypologieTiers.Cheptel), (id.CodePays, id.CodeBellemex, id.NumeroDetenteur, id.TypeTiers));
		// The round trip restores NumeroTiers and DtDebActivite as well, although the id assertion
		// above does not name them.
		Assert.Equal((key.TypeTiers, key.NumeroTiers, key.CodeBellemex, key.NumDetenteur, key.DtDebActivite),
					 (back.TypeTiers, back.NumeroTiers, back.CodeBellemex, back.NumDetenteur, back.DtDebActivite));
	}

	[Fact]
	public void AnoChepBellemexModelKey_RoundTripsThroughItsId_AsAHerdWithoutHolder()
	{
		IMapper mapper = Configuration.CreateMapper();

		var id = mapper.Map<AnoChepBellemexId>(new AnoChepBellemexModelKey { Cheptel = "67123456", CodeEntBellemex = "E0001", Synchro = 2 });
		var back = mapper.Map<AnoChepBellemexModelKey>(id);

		// The herd id has an empty holder number, and Synchro 2 becomes the id's second part;
		// mapping back gives Synchro as the byte 2.
		Assert.Equal(new AnoChepBellemexId(new TiersId("67123456", TypologieTiers.Cheptel, "E0001", string.Empty), 2), id);
		Assert.Equal(("67123456", "E0001", (byte)2), (back.Cheptel, back.CodeEntBellemex, back.Synchro));
	}
}
