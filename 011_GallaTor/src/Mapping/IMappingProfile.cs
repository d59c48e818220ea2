using System;

namespace GallaTor.Mapping
{
    /// <summary>
    /// Définition d'un profile de mapping à implémenter afin de pouvoir l'utiliser dans le service de mapping
    /// </summary>
    public interface IMappingProfile
    {
        /// <summary>
        /// Mode de fonctionnement du profile de mapping (3 modes possibles)
        /// </summary>
        public ProfileMode Mode { get; }

        /// <summary>
        /// Les types mappés (type1 source, type2 destination)
        /// </summary>
        public Type Type1 { get; }
        public Type Type2 { get; }

        /// <summary>
        /// Mappe l'objet Source vers un objet de type OBJECTIF indépendamment du Profile
        /// </summary>
        /// <param name="src"></param>
        /// <returns></returns>
        public object? Map(object src);

        public object? MapBack(object src);
    }
}
