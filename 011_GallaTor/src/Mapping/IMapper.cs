using System.Collections.Generic;

namespace GallaTor.Mapping
{
    /// <summary>
    /// Interface d'un service mapping portant sur les opérations de base
    /// </summary>
    public interface IMapper
    {
        /// <summary>
        /// Mapping d'un objet source vers un objet de destination
        /// </summary>
        TDestination Map<TDestination>(object source);

        /// <summary>
        /// Liste des objets de destination correspondant à une liste d'objets sources
        /// </summary>
        List<TDestination> MapList<TDestination>(IEnumerable<object> sources);
    }
}
