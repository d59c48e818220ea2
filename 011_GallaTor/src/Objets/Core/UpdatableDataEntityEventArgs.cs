using System;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Donnée associée à l'événement BeforeUpdateData ou BeforeUpdateItem
    /// </summary>
    public sealed class UpdatableDataEntityEventArgs : EventArgs
    {
        /// <summary>
        /// Derives the save action from the entity's current data state.
        /// </summary>
        public UpdatableDataEntityEventArgs(UpdatableDataEntity entity)
        {
            // Lève une exception en cas de valeur introuvable
            this.Entity = entity ?? throw new ArgumentNullException(nameof(entity));

            // Added maps to Insert, Modified to Update, Deleted to Delete; Unchanged and any other
            // value map to NonDefini, meaning nothing is to be saved.
            switch (entity.DataState)
            {
                case DataState.Added:
                    this.SaveAction = SaveAction.Insert;
                    break;
                case DataState.Modified:
                    this.SaveAction = SaveAction.Update;
                    break;
                case DataState.Deleted:
                    this.SaveAction = SaveAction.Delete;
                    break;
                case DataState.Unchanged:
                    this.SaveAction = SaveAction.NonDefini;
                    break;
                default:
                    this.SaveAction = SaveAction.NonDefini;
                    break;
            }
        }

        /// <summary>
        /// Constructeur interne (utilisée par les générateurs de code)
        /// </summary>
        /// <param name="entity"></param>
        /// <param name="mode"></param>
        internal UpdatableDataEntityEventArgs(UpdatableDataEntity entity, string mode)
        {
            // No null check here, unlike the public constructor, so Entity may be null.
            this.Entity = entity;

            // Mode codes are single upper-case letters and are case-sensitive; null, "i" or any
            // other string gives NonDefini.
            switch (mode ?? "")
            {
                case "I":
                    this.SaveAction = SaveAction.Insert;
                    break;
                case "U":
                    this.SaveAction = SaveAction.Update;
                    break;
                case "D":
                    this.SaveAction = SaveAction.Delete;
                    break;
                default:
                    this.SaveAction = SaveAction.NonDefini;
                    break;
            }
        }

        /// <summary>
        /// Entité en jeu
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        public UpdatableDataEntity Entity { get; private set; }

        /// <summary>
        /// Action de sauvegarde
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        public SaveAction SaveAction { get; private set; }
    }
}
