namespace GallaTor.Net.Http;

/// <summary>Appel d'Api Rest qui passe un contenu dans le body de la requête.</summary>
public interface IRequestApiCall<TRequest> : IApiCall
{
	TRequest Payload { get; }
}
