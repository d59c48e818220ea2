using System;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Tracks its DataState and saves itself. LockDateStateValue returns a Guid key, and
    /// UnlockDataStateValue needs that same key, so a caller that loses the key cannot release the
    /// lock. Validator adds an outside check without subclassing.
    /// </summary>
    public interface IUpdatableDataEntity : IDataEntity, IEntitySaveSupport
    {
        /// <summary>
        /// Retourne un "DataState" décrivant l'état de cet objet
        /// </summary>
        DataState DataState { get; }

        /// <summary>
        ///Retourne vrai si état de l'objet ne peut plus changer jusqu'à la levée du verrou
        /// </summary>
        bool DataStateIsLocked { get; }

        /// <summary>
        /// Evènement déclenché lorsque l'état de l'objet associé a changé
        /// </summary>
        event EventHandler<DataStateChangedEventArgs> DataStateChanged;

        /// <summary>
        /// Vérouille l'état des données (pourt les modifications ultérieurs). L'application cliente reçoit un moyen 'lockkey' pour déverrouiller ultérieurement l'état.
        /// </summary>
        Guid LockDateStateValue();
        
        /// <summary>
        /// Déverrouille l'état des données de la classe. L'application cliente doit disposer auparavant d'un 'lockkey'
        /// </summary>
        /// <param name="lockkey">Clé de vérouillage de l'état des données de la classe</param>
        void UnlockDataStateValue(Guid lockkey);






        
        /// <summary>
        /// Retourne vrai si l'objet peut être ajouté en base de donnée
        /// </summary>
        bool IsAllowedAjout { get; }
        
        /// <summary>
        /// Retourne vrai si l'objet peut être modifié en base de donnée
        /// </summary>
        bool IsAllowedModification { get; }
        
        /// <summary>
        /// Retourne vrai si l'objet peut être supprimé de la base de donnée
        /// </summary>
        bool IsAllowedSuppression { get; }

        /// <summary>
        /// Demande la suppression de l'objet de la base de données
        /// </summary>
        bool Delete();

        /// <summary>
        /// Restaure les données supprimées par DataState=Deleted
        /// </summary>
        bool Undelete();

        /// <summary>
        /// Evènement déclenché avant que l'entité effectue la validation
        /// </summary>
        event EventHandler<ValidatingEventArgs> Validating;

        /// <summary>
        /// Evènement déclenché quand la validation s'est bien passée
        /// </summary>
        event EventHandler Validated;

        /// <summary>
        /// Evènement déclenché si la validation à échoué
        /// </summary>
        event EventHandler ValidationFailed;

        /// <summary>
        /// Permet à un assemblage externe de valider une entité sans avoir à hériter de cette entité
        /// </summary>
        ExternalEntityValidationFunc Validator { get; set; }

        /// <summary>
        /// Relance la validation des données de l'objet. Retourne vrai si la validation n'a généré aucun message
        /// </summary>
        bool Validate();
    }
}
