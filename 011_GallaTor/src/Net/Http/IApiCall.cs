using System.Collections.ObjectModel;
using System.IdentityModel.Tokens.Jwt;
using System.Net.Http;

namespace GallaTor.Net.Http
{
    /// <summary>
    /// Définit une interface d'appel API de base
    /// </summary>
    public interface IApiCall : IEndpointBuilder, IEndpoint
    {
        /// <summary>
        /// Méthode http à appeler
        /// </summary>
        HttpMethod Method { get; }

        /// <summary>
        /// Liste des headers
        /// </summary>
        ReadOnlyDictionary<string, string> HttpHeaders { get; }

        /// <summary>
        /// Permet de construire un appel anonyme (sans JWT), utile pour certaines méthodes d'API de type UPLOAD
        /// </summary>
        bool IsAnonymous { get; }

        /// <summary>
        /// Méthode pour ajouter du Header à l'appel
        /// </summary>
        /// <param name="name"></param>
        /// <param name="value"></param>
        void AddHttpHeader(string name, string value);

        void AddJwtToken(JwtSecurityToken token);

    }
}
