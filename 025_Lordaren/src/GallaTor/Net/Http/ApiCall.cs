using static GallaTor.Net.Http.ApiCallExtensions;

namespace GallaTor.Net.Http;

/// <summary>
/// The payload comes on top of everything EmptyApiCall carries. Init-only, so it is set once when
/// the call is built.
/// </summary>
public class ApiCall<TRequest> : EmptyApiCall, IRequestApiCall<TRequest>
{
    public TRequest Payload { get; init; }
}
