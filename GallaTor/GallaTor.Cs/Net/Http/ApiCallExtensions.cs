namespace GallaTor.Net.Http;

/// <summary>Extensions des appels d'Api, importées par <see cref="ApiCall{TRequest}"/>, qui n'en appelle aucune.</summary>
public static class ApiCallExtensions
{
}
