using GallaTor.Objets.Core;

namespace GallaTor.Objets.Editions
{
	/// <summary>
	/// Classe abstraite base de toutes les publipostages archivées des objets
    /// qui dérivent de la Classe <see cref="GallaTor.Objets.Core.DataEntity"/>
	/// </summary>
    /// <typeparam name="TEntity">Type d'objet du publipostage archivé</typeparam>
	public abstract class BaseArchivePublipostage<TEntity> : BasePublipostage<TEntity>
        where TEntity : DataEntity
    {
		#region Services protégés de la classe
		/// <summary>
		/// Constructeur par défaut
		/// </summary>
		protected BaseArchivePublipostage()
		{ }
		#endregion

		#region Propriétés et méthodes surchargées
        /// <summary>
        /// Retourne un booléen indiquant que le publipostage est celui d'historique des éditions
        /// </summary>
        public sealed override bool EstArchive
        {
            // Sealed so that every archive mailing reports true; the flags below then switch off
            // every feature that would produce new documents.
            get { return true; }
        }
		/// <summary>
		/// Retourne un booléen indiquant que la fonctionnalité
		/// d'édition de masse n'est pas disponible dans ce type de <see cref="IPublipostage"/>
		/// </summary>
        public sealed override bool CanEditMasse
		{
            // Archive mailings never take part in bulk printing.
            get { return false; }
		}
		/// <summary>
		/// Retourne un booléen indiquant que la fonctionnalité
		/// d'édition ponctuelle n'est pas disponible dans ce type de <see cref="IPublipostage"/>
		/// </summary>
        public sealed override bool CanEditPonctuelle
		{
            // Archive mailings never print a single document either.
            get { return false; }
        }
        /// <summary>
        /// Retourne un booléen indiquant que l'édition de relance n'est pas disponible dans ce type de <see cref="IPublipostage"/>
        /// </summary>
        public sealed override bool CanEditRelance
        {
            // Archive mailings never send reminders.
            get { return false; }
        }
        /// <summary>
        /// Retourne un booléen indiquant que la fonctionnalité
        /// de suivi de réponses n'est pas disponible dans ce type de <see cref="IPublipostage"/>
        /// </summary>
        public sealed override bool CanSuiviReponse
        {
            // Archive mailings never track replies.
            get { return false; }
        }
        /// <summary>
        /// Retourne un booléen indiquant que la fonctionnalité
        /// de réédition de documents n'est pas disponible dans ce type de <see cref="IPublipostage"/>
        /// </summary>
        public sealed override bool HasReedition
        {
            // Archive mailings never reprint documents.
            get { return false; }
        }
        /// <summary>
        /// Retourne un booléen indiquant que ce type d'objet <see cref="IPublipostage"/> peut être
        /// exposé via l'interface utilisateur
        /// </summary>
        public sealed override bool ShowInList
        {
            // Sealed false, so archive mailings never appear in the mailing list shown to the
            // user.
            get { return false; }
        }
        /// <summary>
        /// Retourne un booléen indiquant que l'utilisateur peut modifier depuis l'interface utilisateur
        /// la liste des documents à éditer dans le publipostage
        /// </summary>
        protected sealed override bool AllowChooseDocuments
        {
            // The document list of an archive mailing is fixed and cannot be edited by the user.
            get { return false; }
        }
		#endregion
	}
}
