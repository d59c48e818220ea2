using System;
using GallaTor.Objets.Core;

namespace GallaTor.Data
{
    /// <summary>
    /// Informations relatives aux événements de mise à jour sur les objets de données.
    /// </summary>
    public sealed class EntityDataUpdateEventArgs : EventArgs
    {
        /// <summary>
        /// Constructeur de l'objet contenant les données.
        /// </summary>
        public EntityDataUpdateEventArgs(BaseEntity dataEntity)
        {
            // A null entity is rejected here, so CurrentObject and CurrentObjectType never face a
            // null object.
            CurrentObject = dataEntity ?? throw new ArgumentNullException(nameof(dataEntity));
        }

        /// <summary>
        /// Objet en cours de traitement sur cet événement de mise à jour.
        /// </summary>
        public BaseEntity CurrentObject { get; private set; }

        /// <summary>
        /// Type de l'objet en cours de traitement sur cet événement de mise à jour.
        /// </summary>
        /// <remarks>Permet de faciliter les opérations propres au type de l'objet.</remarks>
        public Type CurrentObjectType => CurrentObject.GetType();
    }
}
