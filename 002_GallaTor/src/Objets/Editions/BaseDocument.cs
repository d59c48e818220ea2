using System;
using System.IO;
using GallaTor.Objets.Core;
using GallaTor.Extensions;

namespace GallaTor.Objets.Editions
{
	/// <summary>
	/// Classe abstraite de base pour les documents d'un publipostage
	/// </summary>
    /// <typeparam name="TEntity">Type d'objet métier manipulé par le document</typeparam>
    public abstract class BaseDocument<TEntity> where TEntity : BaseEntity
    {
        #region Constructeurs
        /// <summary>
        /// Private, so derived documents must use the constructor that takes a copy count.
        /// </summary>
        private BaseDocument()
        {
            State = DocumentState.Closed;
        }
        /// <summary>
        /// Instancie un objet <see cref="BaseDocument{TEntity}"/>
        /// </summary>
        /// <param name="nombreExemplaires">Nombre d'exemplaires du document devant être produits par l'imprimante</param>
        protected BaseDocument(int nombreExemplaires)
        {
            // The state is set before the argument check, so it is already Closed even when the
            // check throws.
            State = DocumentState.Closed;
			// Zero or negative copy counts are rejected; one copy is the minimum.
			if (nombreExemplaires <= 0)
			{
				throw new ArgumentOutOfRangeException(CB_Objets_Editions.BaseDocument_New_ArgumentOutOfRangeException);
			}
            // A new Guid per instance keeps the document distinct while it is written and printed.
            DocumentId = Guid.NewGuid();
            // The mode stays undefined until the mailing sets it through SetDocumentEditMode.
            ModeEdition = ModeEditionDocument.NonDefini;
            NombreExemplaires = nombreExemplaires;
        }
        #endregion
        #region Evènements exposés
        /// <summary>
        /// Evènement produit juste avant l'ouverture du document
        /// </summary>
        public event EventHandler DocumentOpening;
        /// <summary>
        /// Produit l'évènement <see cref="DocumentOpening"/>
        /// </summary>
        /// <param name="e">Arguments d'évènement</param>
        protected virtual void OnDocumentOpening(EventArgs e)
        {
            // Safe when no handler is attached: the null-conditional operator skips the call.
            DocumentOpening?.Invoke(this, e);
        }
        /// <summary>
        /// Evènement produit lorsque le document est pleinement ouvert
        /// </summary>
        public event EventHandler DocumentOpened;
        /// <summary>
        /// Produit l'évènement <see cref="DocumentOpened"/>
        /// </summary>
        /// <param name="e">Arguments d'évènement</param>
        protected virtual void OnDocumentOpened(EventArgs e)
        {
            DocumentOpened?.Invoke(this, e);
        }
        /// <summary>
        /// Evènement produit juste avant la fermeture du document
        /// </summary>
        public event EventHandler DocumentClosing;
        /// <summary>
        /// Produit l'évènement <see cref="DocumentClosing"/>
        /// </summary>
        /// <param name="e">Arguments d'évènement</param>
        protected virtual void OnDocumentClosing(EventArgs e)
        {
            DocumentClosing?.Invoke(this, e);
        }
        /// <summary>
        /// Evènement produit lorsque le document est pleinement fermé
        /// </summary>
        public event EventHandler DocumentClosed;
        /// <summary>
        /// Produit l'évènement <see cref="DocumentClosed"/>
        /// </summary>
        /// <param name="e">Arguments d'évènement</param>
        protected virtual void OnDocumentClosed(EventArgs e)
        {
            DocumentClosed?.Invoke(this, e);
        }
		/// <summary>
		/// Evènement produit lorsqu'une erreur de traitement est prise en compte
		/// </summary>
		public event EventHandler DocumentError;
		/// <summary>
		/// Produit l'évènement <see cref="DocumentError"/>
		/// </summary>
		/// <param name="e">Arguments d'évènement</param>
		protected virtual void OnDocumentError(EventArgs e)
		{
			DocumentError?.Invoke(this, e);
		}
        #endregion
        #region Eléments requis
        /// <summary>
        /// Description du document selon son mode de rédaction, pour information de l'utilisateur
        /// </summary>
        public abstract string Description { get; }
        /// <summary>
        /// Retourne le type de document
        /// </summary>
        public abstract DocumentType TypeDocument { get; }
        #endregion
        #region Méthodes requises
        /// <summary>
        /// Ecriture de l'état du document pour une édition initiale
        /// </summary>
        /// <param name="dataEntity">Données métiers indispensables pour l'édition du document</param>
        protected abstract void ProcessWriteDataEditInitiale(TEntity dataEntity);
        /// <summary>
        /// Ecriture de l'état du document pour une réédition
        /// </summary>
        /// <param name="dataEntity">Données métiers indispensables pour l'édition du document</param>
        /// <param name="editHistoView">Structure multiple vers les informations d'édition du document</param>
        protected abstract void ProcessWriteDataReedition(TEntity dataEntity, IEditHistoView editHistoView);
        /// <summary>
        /// Ecriture de l'état du document pour un relance
        /// </summary>
        /// <param name="dataEntity">Données métiers indispensables pour l'édition du document</param>
        /// <param name="editHisto">Objet de type <see cref="BaseEditHisto"/> contenant les informations d'historique du document de relance</param>
        protected abstract void ProcessWriteDataRelance(TEntity dataEntity, IEditHisto editHisto);
        /// <summary>
        /// Traitemet romettant à vide le document à la suite d'une erreur
        /// </summary>
        /// <param name="dataEntity">Données métiers</param>
        protected abstract void ProcessResetWrittenData(TEntity dataEntity);
        /// <summary>
        /// Imprime le document
        /// </summary>
        /// <param name="imprimante">Information sur l'imprimante à utiliser pour l'impression du document</param>
        public abstract void Print(string imprimante);
        #endregion
        #region Propriétés
        /// <summary>
        /// Retourne un identifiant temporaire du document, à usage en interne pour 
        /// gérer l'information en cours de sa rédaction puis de son impression.
        /// </summary>
        public Guid DocumentId { get; private set; } 
        /// <summary>
        /// Retourne l'état d'un document
        /// </summary>
        public DocumentState State { get; private set; }
        /// <summary>
        /// Retourne le mode d'édition du document - Initiale ou Relance
        /// </summary>
        public ModeEditionDocument ModeEdition { get; private set; }
        /// <summary>
        /// Retourne le nombre d'exemplaires du document
        /// </summary>
        public int NombreExemplaires { get; private set; }
        /// <summary>
        /// Retourne un booléen indiquant qu'il est possible d'archiver le document
        /// sous la forme d'un fichier PDF
        /// </summary>
        public virtual bool SupportsSaveAsPdfFile
        {
            get { return true; }
        }
        #endregion
        #region Méthodes internes
        /// <summary>
        /// Fixer l'état d'un document
        /// </summary>
        /// <param name="state">Nouvelle valeur d'état du document</param>
        protected void SetState(DocumentState state) { State = state; }
        /// <summary>
        /// Fixer le mode d'édition du document
        /// </summary>
        /// <param name="mode">Nouvelle valeur du mode d'édition du document</param>
        protected void SetDocumentEditMode(ModeEditionDocument mode) { ModeEdition = mode; }
        /// <summary>
        /// Positionner le document en statut d'erreur
        /// </summary>
        protected void SetDocumentErrorState()
        {
            // Clears the mode together with the state, so a failed document cannot still claim
            // initial or reminder mode.
            State = DocumentState.Error;
            ModeEdition = ModeEditionDocument.NonDefini;
            // Handlers run after the state is Error, so they see the final values.
            OnDocumentError(EventArgs.Empty);
        }
        /// <summary>
        /// Méthode depuis laquelle le publipostage ordonne au document de s'ouvrir.
        /// La méthode devrait produire l'événement <see cref="BaseDocument{TEntity}.DocumentOpening"/>
        /// </summary>
        internal void OpenDocument()
        {
            // Only raises DocumentOpening; moving the state forward is up to the derived type or
            // its handlers.
            OnDocumentOpening(EventArgs.Empty);
        }
        /// <summary>
        /// Méote depuis laquelle le publipostage ordonne au document de se fermer.
        /// La méthode devrait produire l'événement <see cref="BaseDocument{TEntity}.DocumentClosing"/>
        /// </summary>
        internal void CloseDocument()
        {
            // Only raises DocumentClosing; the state is not changed here.
            OnDocumentClosing(EventArgs.Empty);
        }
        #endregion
        #region Méthodes publiques ou internes
        /// <summary>
        /// Sauve le document en tant que fichier PDF
        /// </summary>
        /// <param name="file">Information sur le chemin du fichier à créer en tant que PDF</param>
        public virtual void SaveAsPdfFile(FileInfo file)
        {
            // Only checks the arguments and the capability; overrides do the actual PDF writing
            // and should call this first.
            if (file == null) { throw new ArgumentNullException(nameof(file)); }
            if (!SupportsSaveAsPdfFile)
            {
                // The message includes the concrete type name, so the log shows which document
                // type cannot be saved as PDF.
                throw new NotSupportedException(
                    CB_Objets_Editions.BaseDocument_SaveAsPdfFile_NotSupportedException.ToFormat(GetType().Name));
            }
        }
        /// <summary>
        /// Ecriture de l'état du document pour une édition initiale
        /// </summary>
        /// <param name="dataEntity">Données métiers indispensables pour l'édition du document</param>
        internal void WriteDataEditInitiale(TEntity dataEntity) { ProcessWriteDataEditInitiale(dataEntity); }
        /// <summary>
        /// Ecriture de l'état du document pour une réédition
        /// </summary>
        /// <param name="dataEntity">Données métiers indispensables pour l'édition du document</param>
        /// <param name="editHistoView">Structure multiple vers les informations d'édition du document</param>
        internal void WriteDataReedition(TEntity dataEntity, IEditHistoView editHistoView) { ProcessWriteDataReedition(dataEntity, editHistoView); }
        /// <summary>
        /// Ecriture de l'état du document pour un relance
        /// </summary>
        /// <param name="dataEntity">Données métiers indispensables pour l'édition du document</param>
        /// <param name="editHisto">Objet de type <see cref="BaseEditHisto"/> contenant les informations d'historique du document de relance</param>
        internal void WriteDataRelance(TEntity dataEntity,IEditHisto editHisto) { ProcessWriteDataRelance(dataEntity,editHisto); }
        /// <summary>
        /// Traitemet romettant à vide le document à la suite d'une erreur
        /// </summary>
        /// <param name="dataEntity">Données métiers</param>
        internal void ResetWrittenData(TEntity dataEntity) { ProcessResetWrittenData(dataEntity); }
        #endregion
    }
}
