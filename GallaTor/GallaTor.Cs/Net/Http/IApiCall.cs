/*
 * Describes a REST API call: its HTTP method, read-only headers, endpoint and whether it is
 * anonymous.
 */
using System.Collections.ObjectModel;
using System.Net.Http;

namespace GallaTor.Net.Http;

/// <summary>Description d'un appel d'Api Rest.</summary>
public interface IApiCall
{
	HttpMethod Method { get; }

	ReadOnlyDictionary<string, string> HttpHeaders { get; }

	string Endpoint { get; }

	bool IsAnonymous { get; }
}
