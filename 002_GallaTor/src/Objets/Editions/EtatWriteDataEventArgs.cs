using System;
using GallaTor.Objets.Core;

namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Informations lors de l'écriture des données pour une objet marketing
    /// </summary>
    /// <typeparam name="TEntity">Type de l'objet métier relatif à l'état</typeparam>
    public sealed class EtatWriteDataEventArgs<TEntity> : EventArgs where TEntity : BaseEntity
    {
        /// <summary>
        /// Constructeur pour une nouvelle édition
        /// </summary>
        /// <param name="dataEntity">l'entité associé</param>
        /// <param name="etat">one objet état</param>
        public EtatWriteDataEventArgs(TEntity dataEntity, BaseEtat etat)
        {
            // Only this constructor gives the initial edition mode; the reprint and follow-up
            // overloads each set their own mode. The mode shows which one of EditHistoView and
            // EditHisto is set.
            this.ModeEdition = ModeEditionDocument.EditInitiale;

            // The explicit null comparison is used because TEntity is generic. Any null entity
            // throws before the other fields are assigned.
            this.DataEntity = (dataEntity == null) ? throw new ArgumentNullException("dataEntity") : dataEntity;
            this.Etat = etat ?? throw new ArgumentNullException("etat");

            this.EditHistoView = null;
            this.EditHisto = null;
            this.Handled = false;
            this.Cancel = false;
        }

        /// <summary>
        /// Constructeur pour une réédition
        /// </summary>
        /// <param name="dataEntity">l'entité associé</param>
        /// <param name="etat">one objet état</param>
        /// <param name="histoView">la version persistante des documents</param>
        public EtatWriteDataEventArgs(TEntity dataEntity, BaseEtat etat, IEditHistoView histoView)
        {
            // In reprint mode EditHistoView is required and EditHisto stays null.
            this.ModeEdition = ModeEditionDocument.ReeditionEditInitiale;

            this.DataEntity = (dataEntity == null) ? throw new ArgumentNullException("dataEntity") : dataEntity;
            this.Etat = etat ?? throw new ArgumentNullException("etat");
            this.EditHistoView = histoView ?? throw new ArgumentNullException("histoView");
            this.EditHisto = null;
            this.Handled = false;
            this.Cancel = false;
        }

        /// <summary>
        /// Constructeur pour une nouvelle édition de suivi
        /// </summary>
        /// <param name="dataEntity">l'entité associé</param>
        /// <param name="etat">one objet état</param>
        /// <param name="editHisto">la version persistante de l'élément d'historique</param>
        public EtatWriteDataEventArgs(TEntity dataEntity, BaseEtat etat, IEditHisto editHisto)
        {
            // In follow-up mode EditHisto is required and EditHistoView stays null, the opposite
            // of the reprint case.
            this.ModeEdition = ModeEditionDocument.Relance;

            this.DataEntity = (dataEntity == null) ? throw new ArgumentNullException("dataEntity") : dataEntity;
            this.Etat = etat ?? throw new ArgumentNullException("etat");
            this.EditHistoView = null;
            this.EditHisto = editHisto ?? throw new ArgumentNullException("editHisto");
            this.Handled = false;
            this.Cancel = false;
        }

        /// <summary>
        /// Mode d'édition courant
        /// </summary>
        public ModeEditionDocument ModeEdition
        {
            get;
            private set;
        }

        /// <summary>
        /// Entité métier
        /// </summary>
        public TEntity DataEntity
        {
            get;
            private set;
        }

        /// <summary>
        /// Etat à traiter
        /// </summary>
        public BaseEtat Etat
        {
            get;
            private set;
        }

        /// <summary>
        /// Version persistante des documents à traiter
        /// </summary>
        public IEditHistoView EditHistoView
        {
            get;
            private set;
        }

        /// <summary>
        /// Version persistante de l'élément d'historique
        /// </summary>
        public IEditHisto EditHisto
        {
            get;
            private set;
        }

        /// <summary>
        /// Indique que le traitement a été correctement effectué
        /// </summary>
        public bool Handled { get; set; }

        /// <summary>
        /// Demande au système d'annuler pour le document le traitement en cours
        /// </summary>
        public bool Cancel { get; set; }
    }
}
