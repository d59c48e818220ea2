using System;
using GallaTor.Objets.Core;

namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Informations concernant le chargement des documents
    /// </summary>
    /// <typeparam name="TEntity">Type de l'objet métier</typeparam>
    public sealed class LoadingGroupeDocumentsEventArgs<TEntity> : EventArgs where TEntity : BaseEntity
    {
        /// <summary>
        /// Constructeur par défaut
        /// </summary>
        /// <param name="mode">mode d'édition des documents</param>
        public LoadingGroupeDocumentsEventArgs(ModeEditionDocument mode)
        {
            this.Mode = mode;
            // The dictionary is created empty and its setter is private, so handlers fill this
            // instance and never replace it.
            this.Groupes = new GroupeDocumentDictionary<TEntity>();
        }

        /// <summary>
        /// Mode d'édition des documents
        /// </summary>
        public ModeEditionDocument Mode
        {
            get;
            private set;
        }

        /// <summary>
        /// Dictionnaire des groupes de documents à traiter
        /// </summary>
        public GroupeDocumentDictionary<TEntity> Groupes
        {
            get;
            private set;
        }
    }
}
