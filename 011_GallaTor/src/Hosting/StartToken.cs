using GallaTor.Domain.Authorization.Entities;
using GallaTor.Logging;

namespace GallaTor.Hosting;

/// <summary>
/// Type utilisé pour fournir les informations nécessaires pour le lancement d'une application.
/// </summary>
public class StartToken
{
    /// <summary>
    /// Informations sur l'application à démarrer.
    /// </summary>
    public IApplication Application { get; set; }

    /// <summary>
    /// Mot de passe de connexion au domaine AD.
    /// </summary>
    [HideInLog]
    public string AdGenericPassword { get; set; }
}
