namespace GallaTor.Objets.Editions
{
    using GallaTor.Objets.Core;
    using System;

    #region BaseMonoGroupPublipostage
    /// <summary>
    /// Représente le publipostage à mettre en place lorsqu'il y a un groupe unquement.
    /// </summary>
    /// <typeparam name="TEntity">Le type de données associé au publipostage.</typeparam>
    public abstract class BaseMonoGroupPublipostage<TEntity> : BasePublipostage<TEntity>
        where TEntity : DataEntity
    {
        #region Private fields
        private readonly BaseGroupeDocument<TEntity> _uniqueGroup;
        #endregion Private fields
        #region Constructors
        /// <summary>
        /// Initialise une instance de <see cref="BaseMonoGroupPublipostage{TEntity}"/>
        /// </summary>
        /// <param name="uniqueGroup">L'unique groupe de documents du publipostage.</param>
        protected BaseMonoGroupPublipostage(BaseGroupeDocument<TEntity> uniqueGroup)
        {
            // The single group is required; null throws here.
            _uniqueGroup = uniqueGroup ?? throw new ArgumentNullException(nameof(uniqueGroup));
        }
        #endregion Constructors

        #region ICapaciteGroupeDocument members
        public override bool HasReedition
        {
            get { return _uniqueGroup.HasReedition; }
        }

        public override int CodeModele
        {
            get { return _uniqueGroup.CodeModele; }
        }

        public override bool ShowInList
        {
            get { return _uniqueGroup.ShowInList; }
        }

        public override string Titre
        {
            get { return _uniqueGroup.Titre; }
        }
        #endregion ICapaciteGroupeDocument members
        #region protected methods
        protected override void OnLoadingGroupeDocuments(LoadingGroupeDocumentsEventArgs<TEntity> e)
        {
            if (e == null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            base.OnLoadingGroupeDocuments(e);

            // Added after the base class processing, so this group comes after any groups the base
            // class adds.
            e.Groupes.Add(_uniqueGroup); // Ajout du groupe à la collection            
        }
        #endregion
    }
    #endregion BaseMonoGroupPublipostage
}
