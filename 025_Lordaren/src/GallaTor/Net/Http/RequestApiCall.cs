using System.Net.Http;

namespace GallaTor.Net.Http
{
    /// <summary>Appel d'API REST où l'on peut passer des valeurs dans la route ou dans le body</summary>
    /// <typeparam name="TRequest">Type du contenu à passer dans le body</typeparam>
    public class RequestApiCall<TRequest> : EmptyApiCall, IRequestApiCall<TRequest>
    {
        /// <summary>Créée un appel d'Api</summary>
        /// <param name="method">Méthode HTTp à appeler</param>
        /// <param name="baseRoute">Route de base de l'API</param>
        /// <param name="version">Version de l'API à appeler</param>
        /// <param name="payload">Contenu à passer dans le body de la requête</param>
        public RequestApiCall(HttpMethod method, string baseRoute, int version, TRequest payload) : base(method, baseRoute, version)
        {
            // The route and version are handled by the base class; this class only holds the body
            // content, which is set once here or in an object initializer.
            Payload = payload;
        }

        /// <summary>Contenu à passer dans le Json body de la requête</summary>
        public TRequest Payload { get; init; }
    }
}
