using System;
using GallaTor.Objets.Core;
using GallaTor.Office;
using GallaTor.UI.Core;

namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Classe de base pour les Publipostage Office simples reposant sur un seul groupe de document
    /// </summary>
    public abstract class BaseOfficeOpenXmlMonoGroupPublipostage<TEntity>
        :
        BaseOfficeOpenXmlPublipostage<TEntity>
        where TEntity : DataEntity
    {
        #region Fields
        /// <summary>
        /// This single group supplies every overridden property and is the only group added when
        /// groups are loaded.
        /// </summary>
        private readonly BaseGroupeDocument<TEntity> _uniqueGroup;
        #endregion
        #region Constructors
        /// <summary>
        /// Crée un Publipostage Office simple reposant sur un seul groupe de document
        /// </summary>
        /// <param name="uniqueGroup">Groupe unique</param>
        protected BaseOfficeOpenXmlMonoGroupPublipostage(BaseGroupeDocument<TEntity> uniqueGroup) : base()
        {
            // A null group is refused at construction, so the property getters below never need to
            // check for null.
            _uniqueGroup = uniqueGroup ?? throw new ArgumentNullException("uniqueGroup");
        }
        #endregion

        #region Properties
        /// <summary>
        /// Caractérise si le publipostage gère les réeditions
        /// </summary>
        public override bool HasReedition
        {
            get
            {
                return _uniqueGroup.HasReedition;
            }
        }
        /// <summary>
        /// Code du modèle du publipostage
        /// </summary>
        public override int CodeModele
        {
            get
            {
                return _uniqueGroup.CodeModele;
            }
        }
        /// <summary>
        /// Caractérise si les documents gérés apparaissent dans la liste
        /// </summary>
        public override bool ShowInList
        {
            get
            {
                return _uniqueGroup.ShowInList;
            }
        }
        /// <summary>
        /// Titre utilisé pour l'impression
        /// </summary>
        public override string Titre
        {
            get
            {
                return _uniqueGroup.Titre;
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Chargement des groupes de ducuments
        /// </summary>
        /// <param name="e">Arguments de l'évènement <see cref="LoadingGroupeDocumentsEventArgs{TEntity}"/></param>
        protected override void OnLoadingGroupeDocuments(LoadingGroupeDocumentsEventArgs<TEntity> e)
        {
            if (e == null)
            {
                throw new ArgumentNullException("e");
            }
            base.OnLoadingGroupeDocuments(e);
            // The base handler runs first, then this group is appended. Any groups the base added
            // stay in the list alongside it.
            e.Groupes.Add(_uniqueGroup);
        }
        #endregion
    }
}
