/*
 * Tests how BaseApiCallBuilder subclasses build calls. The route's {0} takes the version, AddPath
 * adds segments after a '/', and AddParam builds a query string in the order the parameters were
 * added. A bool is written in lower case and a DateTime is written as yyyy-MM-ddTHH:mm:ss. A
 * second parameter or header with the same name is rejected.
 */
using System.Net.Http;
using GallaTor.Net.Http;

namespace Lordaren.Tests;

public class ApiCallBuilderTests
{
	sealed class TiersCalls : BaseApiCallBuilder
	{
		public TiersCalls(string baseRoute) : base(baseRoute) { }

		public EmptyApiCall Adresses(int version) => NewEmptyCall(HttpMethod.Get, version);

		/// <summary>
		/// Rename always uses version 1, and its argument becomes the call's Payload.
		/// </summary>
		public RequestApiCall<string> Rename(string nom) => NewRequestCall(HttpMethod.Put, 1, nom);
	}

	[Fact]
	public void Endpoint_HoldsVersionPathPartsAndQueryString()
	{
		var call = new TiersCalls("api/v{0}/tiers").Adresses(2);
		call.AddPath("42", "adresses");
		call.AddParam("actives", true);
		call.AddParam("depuis", new DateTime(2024, 1, 31, 8, 5, 0));
		call.AddParam("max", 10);

		Assert.Equal(HttpMethod.Get, call.Method);
		Assert.Equal("api/v2/tiers/42/adresses?actives=true&depuis=2024-01-31T08:05:00&max=10", call.Endpoint);
	}

	[Fact]
	public void Endpoint_TrailingSlashOfTheRouteIsNotDoubled_AndBodyIsKept()
	{
		// With the trailing '/' in "api/v{0}/", AddPath("tiers") gives "api/v1/tiers" and not
		// "api/v1//tiers".
		var call = new TiersCalls("api/v{0}/").Rename("Dupont");
		call.AddPath("tiers");

		Assert.Equal("api/v1/tiers", call.Endpoint);
		Assert.Equal("Dupont", call.Payload);
	}

	[Fact]
	public void SecondParamOrHeaderOfTheSameName_IsRefused()
	{
		var call = new TiersCalls("api/v{0}/tiers").Adresses(1);
		call.AddParam("max", 10);
		call.AddHttpHeader("Authorization", "Bearer x");

		var param = Assert.Throws<InvalidOperationException>(() => call.AddParam("max", 20));
		var header = Assert.Throws<InvalidOperationException>(() => call.AddHttpHeader("Authorization", "Bearer y"));

		Assert.Equal("Key 'max' already exists", param.Message);
		Assert.StartsWith("Header 'Authorization' already exists.", header.Message);
	}
}
