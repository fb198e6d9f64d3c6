using System.Net.Http;

namespace GallaTor.Net.Http
{
    /// <summary>Appel d'API REST où l'on peut passer des valeurs dans la route et dans le body ou accéder à des valeurs retournées.</summary>
    /// <typeparam name="TRequest">Type du contenu à passer dans le body</typeparam>
    /// <typeparam name="TResponse">Type du contenu à récupérer en cas de succès</typeparam>
    public class FullApiCall<TRequest, TResponse> : ResponseApiCall<TResponse>, IRequestApiCall<TRequest>
    {
        /// <summary>Créée un appel d'Api</summary>
        /// <param name="method">Méthode HTTp à appeler</param>
        /// <param name="baseRoute">Route de base de l'API</param>
        /// <param name="version">Version de l'API à appeler</param>
        /// <param name="payload">Contenu à passer dans le body de la requête</param>
        public FullApiCall(HttpMethod method, string baseRoute, int version, TRequest payload)
            : base(method, baseRoute, version)
        {
            // Payload is init-only, so after construction it can only be changed inside an object
            // initializer.
            Payload = payload;
        }

        /// <summary>Contenu à passer dans le Json body de la requête</summary>
        public TRequest Payload { get; init; }
    }
}
