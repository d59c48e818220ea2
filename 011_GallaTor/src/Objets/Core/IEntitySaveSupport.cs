using System;
using GallaTor.Data;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Shared by IUpdatableDataEntity and IUpdatableDataEntityCollection, so one save routine can
    /// handle a single entity or a whole collection.
    /// </summary>
    public interface IEntitySaveSupport
    {
        /// <summary>
        /// Evènement survenant avant de sauvegarder l'entité
        /// </summary>
        event EventHandler<UpdatableDataEntityEventArgs> DataSaving;

        /// <summary>
        /// Evènement survenant après avoir sauvegardé l'entité
        /// </summary>
        event EventHandler<UpdatableDataEntityEventArgs> DataSaved;

        /// <summary>
        /// Evènement survenant lorsqu'une erreur a eu lieu pendant la sauvegarde d'une entité
        /// </summary>
        event EventHandler<UpdatableDataEntityEventArgs> DataSaveError;

        /// <summary>
        /// Enregistre cette entité en base de données
        /// </summary>
        bool SaveToDatabase();
       
        /// <summary>
        /// Indique si l'état des données n'a pas été transféré en base de données
        /// </summary>
        bool IsDirty { get; }

        /// <summary>
        /// Retourne vrai si l'entité est en cours de sauvegarde
        /// </summary>
        bool IsDataSaving { get; }
    }
}
