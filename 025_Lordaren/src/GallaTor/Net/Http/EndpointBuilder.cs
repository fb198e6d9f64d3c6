using GallaTor.Extensions;

using System;
using System.Collections.Generic;

namespace GallaTor.Net.Http
{
    /// <summary>Défini un end-point d'Api Rest</summary>
    public sealed class EndpointBuilder : IEndpointBuilder
    {
        /// <summary>Chemin relatif du end-point</summary>
        private string _endpointPath;

        /// <summary>Paramètres de la requête sur le end-point</summary>
        private readonly Dictionary<string, string> _endpointParams;

        /// <summary>Permet de constuire un end-point d'Api Rest</summary>
        /// <param name="baseRoute">route de base de type Http Get</param>
        internal EndpointBuilder(string baseRoute)
        {
            // The base route is kept as given; AddPath only ever appends to it, so any trailing
            // slash here decides whether the first segment gets a '/' added.
            _endpointPath = baseRoute;
            _endpointParams = [];
        }

        /// <summary>Retourne la représentation textuelle de ce end-point</summary>
        /// <returns>Requête construite au format relatif</returns>
        public override string ToString()
        {
            string resultat = _endpointPath;

            // With no parameters the bare path is returned with no trailing '?'.
            if (_endpointParams.Count > 0)
            {
                List<string> urlParams = [];
                foreach (var x in _endpointParams)
                {
                    // Keys and values are written as stored, with no URL escaping, so callers must
                    // pass values that are already safe in a query string.
                    urlParams.Add($"{x.Key}={x.Value}");
                }
                // Parameters follow the dictionary's enumeration order; for example path
                // "api/v1/items" with a=1 and b=x gives "api/v1/items?a=1&b=x".
                string queryString = string.Join('&', urlParams);

                resultat = $"{resultat}?{queryString}";
            }

            return resultat;
        }

        /// <summary>Ajoute un chemin relatif d'accès vers la ressource POINTEE par l'API Rest.</summary>
        /// <param name="relativePath">Chemin relatif à placer en fin de route</param>
        public void AddPath(string relativePath)
        {
            ArgumentNullException.ThrowIfNull(relativePath, nameof(relativePath));

            // This avoids a doubled slash: "api/" + "items" gives "api/items", and "api" + "items"
            // gives "api/items" too.
            if (_endpointPath.EndsWith('/'))
            {
                _endpointPath += relativePath;
                return;
            }

            _endpointPath += '/' + relativePath;
        }

        /// <summary>Ajoute les segments fournis comme chemin relatif d'accès vers la ressource POINTEE par l'API Rest.</summary>
        /// <param name="pathParts">Liste des segments</param>
        public void AddPath(params string[] pathParts)
        {
            // Each segment goes through the single-segment overload, so a null part throws
            // ArgumentNullException and the earlier parts stay appended.
            foreach (string part in pathParts)
            {
                AddPath(part);
            }
        }

        /// <summary>Ajoute un paramètre de requête pour le end-point</summary>
        /// <param name="key">Nom du paramètre</param>
        /// <param name="value">Valeur du paramètre</param>
        public void AddParam(string key, string value)
        {
            // A key can only be added once; a second AddParam with the same key throws instead of
            // overwriting the first value.
            if (_endpointParams.ContainsKey(key))
            {
                throw new InvalidOperationException(CB_Net_Http.EndpointBuilder_AddParam_InvalidOperationException.ToFormatInvariant(key));
            }

            _endpointParams.Add(key, value);
        }

        /// <summary>Ajoute un paramètre de requête pour le end-point</summary>
        /// <param name="key">Nom du paramètre</param>
        /// <param name="value">Valeur du paramètre (date/heure)</param>
        public void AddParam(string key, DateTime value)
        {
            // The date is formatted to the second with no time zone marker, so its Kind is not
            // carried into the query.
            AddParam(key, value.ToCustomString("yyyy-MM-ddTHH:mm:ss"));
        }

        /// <summary>Ajoute un paramètre de requête pour le end-point</summary>
        /// <param name="key">Nom du paramètre</param>
        /// <param name="value">Valeur du paramètre</param>
        public void AddParam(string key, int value)
        {
            AddParam(key, value.ToString());
        }

        /// <summary>Ajoute un paramètre de requête pour le end-point</summary>
        /// <param name="key">Nom du paramètre</param>
        /// <param name="value">Valeur du paramètre</param>
        public void AddParam(string key, byte value)
        {
            AddParam(key, value.ToString());
        }

        /// <summary>Ajoute un paramètre de requête pour le end-point</summary>
        /// <param name="key">Nom du paramètre</param>
        /// <param name="value">Valeur du paramètre</param>
        public void AddParam(string key, bool value)
        {
            // The literals are lower case on purpose, unlike bool.ToString() which would give
            // "True" or "False".
            if (value)
            {
                AddParam(key, "true");
                return;
            }

            AddParam(key, "false");
        }
    }
}
