using System;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Représente une entité pouvant recharger ses données dans l'application client avec celles d'un autre utilisateur
    /// </summary>
    public interface IReloadableEntity
    {
        /// <summary>
        /// Recharge l'état des données en base vers cet objet
        /// </summary>
        /// <returns>true si l'état a bien été rechargé et synchronisé</returns>
        bool Reload();

        /// <summary>
        /// Retourne vrai si l'entité est en cours de rechargement de données
        /// </summary>
        bool IsDataReloading { get; }

        /// <summary>
        /// Evènement déclenché lorsque l'entité va recharger ses données (ex: DataReload)
        /// </summary>
        event EventHandler DataReloading;

        /// <summary>
        /// Evènement déclenché après que l'entité ait rechargé ses données (ex: DataReload)
        /// </summary>
        event EventHandler DataReloaded;
    }
}
