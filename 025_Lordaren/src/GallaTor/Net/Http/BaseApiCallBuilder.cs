/*
 * Base classes that hold one route and pass it, with a caller-chosen HTTP method and version, to
 * the constructors of the four call kinds. The generic variant fixes the response type, so
 * subclasses only name the request type.
 */
using GallaTor.Extensions;
using System.Net.Http;

namespace GallaTor.Net.Http;

public abstract class BaseApiCallBuilder
{
	public BaseApiCallBuilder(string baseRoute)
	{
		BaseRoute = baseRoute;
	}

	/// <summary>
	/// Init-only, so every call this builder creates uses the route the subclass constructor set.
	/// </summary>
	protected string BaseRoute { get; init; }

	protected EmptyApiCall NewEmptyCall(HttpMethod method, int version)
	{
		return new EmptyApiCall(method, BaseRoute, version);
	}

	protected ResponseApiCall<TResponse> NewResponseCall<TResponse>(HttpMethod method, int version)
	{
		return new ResponseApiCall<TResponse>(method, BaseRoute, version);
	}

	protected RequestApiCall<TRequest> NewRequestCall<TRequest>(HttpMethod method, int version, TRequest payload)
	{
		return new RequestApiCall<TRequest>(method, BaseRoute, version, payload);
	}

	protected FullApiCall<TRequest, TResponse> NewFullCall<TRequest, TResponse>(HttpMethod method, int version, TRequest payload)
	{
		return new FullApiCall<TRequest, TResponse>(method, BaseRoute, version, payload);
	}
}

/// <summary>
/// Its overloads forward to the base generic methods with TResponse filled in.
/// </summary>
public abstract class BaseApiCallBuilder<TResponse> : BaseApiCallBuilder
{
	public BaseApiCallBuilder(string baseRoute) : base(baseRoute) { }

	protected ResponseApiCall<TResponse> NewResponseCall(HttpMethod method, int version)
	{
		return this.NewResponseCall<TResponse>(method, version);
	}

	protected FullApiCall<TRequest, TResponse> NewFullCall<TRequest>(HttpMethod method, int version, TRequest payload)
	{
		return this.NewFullCall<TRequest, TResponse>(method, version, payload);
	}
}
