using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using GallaTor.Extensions;

namespace GallaTor.UI.Core
{
    /// <summary>
    /// Collection d'objet pour remplir une Combo Box 
    /// </summary>
    /// <typeparam name="TIdentifiant">Type d'indentifant unique</typeparam>
    /// <typeparam name="TDescription">Type de description</typeparam>
    /// <typeparam name="TComboItem">Type de la collection</typeparam>
    /// <remarks>
    /// Ctor protected
    /// </remarks>
    /// <param name="allowDuplicateKeys">Si true, les doublons sont acceptés</param>
    public abstract class ComboItemCollection<TIdentifiant, TDescription, TComboItem>(bool allowDuplicateKeys) : Collection<ComboItem<TIdentifiant, TDescription>> where TComboItem : ComboItem<TIdentifiant, TDescription>
    {
        /// <summary>
        /// Gestion de la méthode de compare avant d'ajout ou de retrait d'element.
        /// </summary>
        private HashSet<TIdentifiant> _hSet = [];

        /// <summary>
        /// Ctor protected
        /// </summary>
        /// <param name="allowDuplicateKeys">Si true, les doublons sont acceptés</param>
        /// <param name="items">Collection d'objet a deserialiser</param>
        protected ComboItemCollection(bool allowDuplicateKeys, IEnumerable<TComboItem> items) : this(allowDuplicateKeys)
        {
            // Every item is added through InnerAdd, so the rules for null and duplicate keys also
            // apply to the initial items.
            if (items == null)
            {
                throw new ArgumentNullException("items");
            }

            foreach (TComboItem item in items)
            {
                // Items are added in the order they are enumerated. With duplicates refused, the
                // first repeated Id throws and stops the loop, leaving the earlier items in the
                // collection.
                this.InnerAdd(item);
            }
        }

        /// <summary>
        /// Obtient la valeur indiquant si la collection autorise les doublons
        /// </summary>
        protected bool DuplicateKeysAllowed { get; private set; } = allowDuplicateKeys;

        /// <summary>
        /// Insertion d'un élément dans la collection
        /// </summary>
        /// <param name="item">Element a ajouter</param>
        /// <exception cref="InvalidOperationException"></exception>
        public void Add(TComboItem item)
        {
            this.InnerAdd(item);
        }

        /// <summary>
        /// Nettoyage de la collection
        /// </summary>
        public new void Clear()
        {
            base.Clear();
            // The key set is rebuilt together with the list. Otherwise ContainsKey would keep
            // reporting keys that have been removed.
            this._hSet = [];
        }

        /// <summary>
        /// Recherche de la présence d'une cle dans la collection
        /// </summary>
        /// <param name="key">Cle à rechercher dans la collection</param>
        /// <returns>Vrai quand la cle existe</returns>
        /// <exception cref="ArgumentException"></exception>
        public bool ContainsKey(TIdentifiant key)
        {
            // The answer comes from the key set, not from a scan of the list. It therefore
            // reflects only items that went through InnerAdd.
            return this._hSet != null && this._hSet.Contains(key);
        }

        /// <summary>
        /// Retrait d'un élément de la collection
        /// </summary>
        /// <param name="index">Index de l'element a retirer</param>
        protected override void RemoveItem(int index)
        {
            this._hSet.Remove(this[index].Id);
            base.RemoveItem(index);
        }

        /// <summary>
        /// Ajout d'un élément a la collection
        /// </summary>
        /// <param name="item">Element a insérer</param>
        /// <exception cref="ArgumentNullException"></exception>
        /// <exception cref="InvalidOperationException"></exception>
        protected void InnerAdd(TComboItem item)
        {
            if (item == null)
            {
                throw new ArgumentNullException("item");
            }

            // The key set decides whether an Id is already present, so each lookup costs one hash
            // lookup regardless of the collection's size.
            if (this._hSet.Contains(item.Id))
            {
                // When duplicates are allowed, an item whose Id is already present is skipped, not
                // inserted. The first item with a given Id is the one kept.
                if (!this.DuplicateKeysAllowed)
                {
                    throw new InvalidOperationException(CB_UI_Core.ComboItemCollection_DuplicateKey_Exception.ToFormatInvariant(item.Id));
                }
            }
            else
            {
                // The list and the key set are updated together here, which keeps one entry in the
                // set for each Id in the list.
                base.Add(item);
                this._hSet.Add(item.Id);
            }
        }
    }
}
