using System.Collections;
using System.Data;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Adds bulk deletion, changed-item tracking and a Fill overload with per-element validation.
    /// DeleteOnListRemove decides whether removing an item from the list deletes it.
    /// </summary>
    public interface IUpdatableDataEntityCollection : IDataEntityCollection, IEntitySaveSupport
    {
        /// <summary>
        /// Remplit (recharge) la collection des données.
        /// </summary>
        /// <param name="bClearCollectionBefore">Retourne vide les précédentes valeurs</param>
        /// <param name="bAutoValidateOnElementLoading">Effectue une validation automatique des données de chaque "couple" élément/clé</param>
        /// <param name="dTable">Table DataTable contenant les données</param>
        void Fill(bool bClearCollectionBefore, bool bAutoValidateOnElementLoading, DataTable dTable);

        /// <summary>
        /// Retourne ou défini si cette entité effectue une auto-validation après l'ajout d'un nouvel élément dans l'entité
        /// </summary>
        bool AutoValidateOnAdding { get; set; }

        /// <summary>
        /// Supprimes tous les éléments de cette entité
        /// </summary>
        bool DeleteAll();

        /// <summary>
        /// Supprime tous les éléments sélectionnés de cette entité si l'élément possède une 'Selection' (propriété interne)
        /// </summary>
        bool DeleteAllSelected();

        /// <summary>
        /// Retourne ou défini si les éléments d'une collection doivent être supprimés lorsqu'ils sont retirés de la collection
        /// </summary>
        bool DeleteOnListRemove { get; set; }

        /// <summary>
        /// Collection des éléments ayant changé (non chargés depuis la DB)
        /// </summary>
        ICollection UntypedChangedItems { get; }


        /// <summary>
        /// Retire tous les enregistrements n'ayant pas subi de changement.
        /// </summary>
        void ClearUselessObjects();
    }
}
