using System;

namespace GallaTor.Net.Http
{
    /// <summary>
    /// Interface pour la construction d'un endpoint API
    /// </summary>
    public interface IEndpointBuilder
    {
        /// <summary>
        /// Méthode pour ajouter une portion de chemin (endpoint + chemin de l'api)
        /// </summary>
        /// <param name="relativePath"></param>
        void AddPath(string relativePath);

        /// <summary>
        /// Méthode de surcharge pour ajouter plusieurs portions de chemin
        /// </summary>
        /// <param name="pathParts"></param>
        void AddPath(params string[] pathParts);

        /// <summary>
        /// Afin de filtrer les appels, on peut ajouter un paramètre a l'appel API qui pourra (ou non) être récupéré par l'API
        /// </summary>
        /// <param name="key"></param>
        /// <param name="value"></param>
        void AddParam(string key, string value);
        void AddParam(string key, DateTime value);
        void AddParam(string key, DateOnly value);
        void AddParam(string key, TimeOnly value);
        void AddParam(string key, int value);
        void AddParam(string key, byte value);
        void AddParam(string key, bool value);
    }
}
