using System;

namespace GallaTor.Data
{
    /// <summary>
    /// Informations relatives à l'événement de fin de requête.
    /// </summary>
    public sealed class EndExecQueryEventArgs : EventArgs
    {
        /// <summary>
        /// Constructeur de l'objet contenant les données.
        /// </summary>
        public EndExecQueryEventArgs(Guid processUniqueId)
        {
            // Identifies the query run whose execution has ended.
            ProcessUniqueId = processUniqueId;
        }

        /// <summary>
        /// Identifiant unique de la requête.
        /// </summary>
        public Guid ProcessUniqueId { get; private set; }
    }
}
