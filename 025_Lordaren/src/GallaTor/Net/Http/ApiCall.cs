/*
 * Adds a typed request payload to the method, base route and version kept by EmptyApiCall; the
 * payload is set in the constructor or through init.
 */
using static GallaTor.Net.Http.ApiCallExtensions;
using System.Net.Http;

namespace GallaTor.Net.Http;

public class ApiCall<TRequest> : EmptyApiCall, IRequestApiCall<TRequest>
{
    public ApiCall(HttpMethod method, string baseRoute, int version, TRequest payload) : base(method, baseRoute, version)
    {
        Payload = payload;
    }

    public TRequest Payload { get; init; }
}
