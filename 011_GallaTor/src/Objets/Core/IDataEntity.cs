using System;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// InterbFace de base pour les objets "Entity Post .NET 2003" agissant directement avec la DB
    /// </summary>
    public interface IDataEntity : IEntity, IReloadableEntity
    {
        /// <summary>
        /// Retourne true si l'élément a déjà été enregistré en base
        /// </summary>
        bool EstPersistant { get; }
        
        /// <summary>
        /// Retourne vrai si l'entité  est en cours de chargement de données depuis la base
        /// </summary>
        bool IsDataLoading { get; }
        
        /// <summary>
        /// Evènement levé lorsque les données sont chargées
        /// </summary>
        event EventHandler DataLoaded;

        /// <summary>
        /// Evènement levé lorsque l'entité va recharger ses données
        /// </summary>
        event EventHandler DataLoading;
        
        //2.7.0 : Backcompatibility field
        /// <summary>
        /// Retourne vrai si cet entité est en lecture seule. *** 2.7.0 / backcompatibility
        /// </summary>
        bool IsReadOnly { get; }

        /// <summary>
        /// Retourne vrai si cet entité peut être affichée à l'écran. *** 2.7.0 / backcompatibility
        /// </summary>
        bool IsAllowedAffichage { get; }
    }
}
