/*
 * Describes one HTTP call with no payload: its method, a versioned route, the path parts and query
 * parameters gathered by an EndpointBuilder, its request headers and an anonymous flag. Endpoint
 * and HttpHeaders reflect the state at the moment they are read.
 */
using GallaTor.Core;
using GallaTor.Extensions;
using System.Collections.ObjectModel;
using System.IdentityModel.Tokens.Jwt;
using System.Net.Http;

namespace GallaTor.Net.Http;

public class EmptyApiCall : IApiCall, IEndpointBuilder
{
	private readonly string _baseRoute;
	private readonly EndpointBuilder _endpointBuilder;
	private readonly Dictionary<string, string> _httpHeaders;

	public EmptyApiCall
	(
		HttpMethod method
		, string baseRoute
		, int version
	)
	{
		this.Method = method;

		// The stored route is baseRoute passed through ToFormat with the version, and the endpoint
		// builder starts from that result.
		this._baseRoute = baseRoute.ToFormat(version);

		_endpointBuilder = new EndpointBuilder(_baseRoute);

		_httpHeaders = new Dictionary<string, string>();

		this.IsAnonymous = false;
	}

	public HttpMethod Method { get; init; }

	/// <summary>
	/// Each access returns a new read-only wrapper over the live dictionary, so later AddHttpHeader
	/// calls show through it.
	/// </summary>
	public ReadOnlyDictionary<string, string> HttpHeaders => new ReadOnlyDictionary<string, string>(_httpHeaders);

	public string Endpoint => _endpointBuilder.ToString();

	public bool IsAnonymous { get; private set; }

	#region HttpHeader

	public void AddHttpHeader(string name, string value)
	{
		// Names are compared with the default case-sensitive comparer, and a repeated name throws
		// instead of overwriting.
		if (_httpHeaders.ContainsKey(name))
			throw new InvalidOperationException(CB_Net_Http.ApiCall_AddHttpHeader_InvalidOperationException.ToFormatInvariant(name));

		_httpHeaders.Add(name, value);
	}

	public void AddJwtToken(JwtSecurityToken token)
	{
		ArgumentNullException.ThrowIfNull(token, nameof(token));

		// This goes through AddHttpHeader, so adding a second token, or adding one after an
		// Authorization header, throws.
		AddHttpHeader("Authorization", "Bearer " + token.RawData);
	}

	public void SetAnonymous()
	{
		// The flag cannot be reset to false.
		this.IsAnonymous = true;
	}

	#endregion HttpHeader
	#region Endpoint et paramètres d'URL

	public void AddPath(string relativePath)
	{
		_endpointBuilder.AddPath(relativePath);
	}

	public void AddPath(params string[] pathParts)
	{
		_endpointBuilder.AddPath(pathParts);
	}

	public void AddParam(string key, string value)
	{
		_endpointBuilder.AddParam(key, value);
	}

	public void AddParam(string key, DateTime value)
	{
		_endpointBuilder.AddParam(key, value);
	}

	public void AddParam(string key, int value)
	{
		_endpointBuilder.AddParam(key, value);
	}

	public void AddParam(string key, byte value)
	{
		_endpointBuilder.AddParam(key, value);
	}

	public void AddParam(string key, bool value)
	{
		_endpointBuilder.AddParam(key, value);
	}
	#endregion Endpoint et paramètres d'URL
}
