using System;
using System.Collections;
using GallaTor.Data;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Interface devant être utilisée pour toute collection répondant aux construteurs d'objets issus des Stored Procedures
    /// </summary>
    public interface IEntityCollection : GallaTor.Data.IDataLoading,
                                         System.ComponentModel.IBindingList,
                                         System.Runtime.Serialization.ISerializable,
                                         System.ComponentModel.INotifyPropertyChanged,
                                         System.ComponentModel.INotifyPropertyChanging
    {
        /// <summary>
        /// Collection des éléments marqués en tant que "à supprimer"
        /// </summary>
        ICollection UntypedRemovedItems { get; }

        /// <summary>
        /// Collection des éléments marqués en tant que "sélectionnés" (selected)
        /// </summary>
        ICollection UntypedSelectedItems { get; }

        /// <summary>
        /// Indique ou défini si la collection est en lecture seule
        /// </summary>
        bool LectureSeule { get; set; }
  
        /// <summary>
        /// Retourne le type de la classe objet manipulé par cette collection
        /// </summary>
        Type ItemType { get; }

        /// <summary>
        /// Retourne l'item possédant l'Guid donné
        /// </summary>
        object UntypedFindObjectByGuid(string sId, bool bGetCopy);

        /// <summary>
        /// Retourne l'indexe de l'item de la liste dont l'guid correspond à l'argument sId.
        /// </summary>
        /// <returns>L'index de l'objet recherché, ou -1 si inexistant</returns>
        int FindObjectIndexByGuid(string sId);

        /// <summary>
        /// Retourne le nombre total des éléments d'une collection qui possède la "selection" (propriété de sélection)
        /// </summary>
        int NombreTotalSelectionne { get; }

        /// <summary>
        /// Sélectionne tous les éléments de la liste
        /// </summary>
        void SelectAll();

        /// <summary>
        /// Sélectionne tous les éléments de la liste
        /// </summary>
        void SelectAll(bool bLockListChangedEvent);

        /// <summary>
        /// Désélectionne tous les éléments de la liste
        /// </summary>
        void SelectNone();

        /// <summary>
        /// Désélectionne tous les éléments de la liste
        /// </summary>
        void SelectNone(bool bLockListChangedEvent);

        /// <param name="element">L'object ItemType qui a changé</param>
        void UntypedUpdateElement(object element, ActionRealiseSurObjet action);


        /// <summary>
        /// Collection de tous les élements de l'entité ayant l'Etat <> Deleted
        /// </summary>
        ICollection UntypedActiveItems { get; }



        /// <summary>
        /// Défini / Consulte une valeur quelconque (ref passée) attachée à cet objet
        /// </summary>
        object Tag { get; set; } //Tag non sérialisé et donc non perpétué d'une application à l'autre
    }
}
