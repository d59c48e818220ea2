using System;

namespace GallaTor.Data
{
    /// <summary>
    /// Informations relatives à l'événement de fin de requête.
    /// </summary>
    public sealed class EndLoadDataEventArgs : EventArgs
    {
        /// <summary>
        /// Constructeur de l'objet contenant les données.
        /// </summary>
        public EndLoadDataEventArgs(Guid processUniqueId)
        {
            // Identifies the process whose data load has ended.
            ProcessUniqueId = processUniqueId;
        }

        /// <summary>
        /// Identifiant unique de la requête.
        /// </summary>
        public Guid ProcessUniqueId { get; private set; }
    }
}
