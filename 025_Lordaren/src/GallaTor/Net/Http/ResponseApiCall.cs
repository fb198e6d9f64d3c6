using System.Net.Http;

namespace GallaTor.Net.Http
{
    /// <summary>Appel d'API REST où l'on peut accéder à une réponse</summary>
    /// <typeparam name="TResponse">Type du contenu à récupérer</typeparam>
    public class ResponseApiCall<TResponse> : EmptyApiCall
    {
        /// <summary>Créée un appel d'Api</summary>
        /// <param name="method">Méthode HTTp à appeler</param>
        /// <param name="baseRoute">Route de base de l'API</param>
        /// <param name="version">Version de l'API à appeler</param>
        public ResponseApiCall(HttpMethod method, string baseRoute, int version)
            : base(method, baseRoute, version)
        {

        }
    }
}
