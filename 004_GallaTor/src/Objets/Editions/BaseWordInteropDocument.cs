using System;
using System.IO;
using GallaTor.Office;
using GallaTor.Objets.Core;
using GallaTor.UI.Core;
using GallaTor.Extensions;

using CB_Objets_Editions = GallaTor.Objets.Editions.Resources.Editions;

namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Document Word
    /// </summary>
    public abstract class BaseWordInteropDocument<TEntity>
        :
        BaseWordDocument<TEntity, Office.Interop.WordDocument>
        where TEntity : BaseEntity
    {
        #region Fields
        /// <summary>
        /// The shared Word instance (WordApplication.NewInstance), the one the mail merge opened.
        /// </summary>
        private Office.Interop.WordApplication _wordApp;
        #endregion

        #region Evenements

        /// <summary>
        /// Survient lors de l'ouverture du document
        /// </summary>
        public event EventHandler<LoadingDocumentsInteropEventArgs> LoadingDocuments;

        /// <summary>
        /// Survient lors de l'ouverture du document
        /// </summary>
        /// <param name="e">Arguments étendus</param>
        protected virtual void OnLoadingDocuments(LoadingDocumentsInteropEventArgs e)
        {
            LoadingDocuments?.Invoke(this, e);
        }
        #endregion

        #region Constructors
        /// <summary>
        /// Crée un nouvel objet de gestion de document WORD Interop de type <see cref="DocumentState.Error"/>
        /// </summary>
        /// <param name="nombreExemplaires">Nombre d'exemplaires du document à imprimer</param>
        protected BaseWordInteropDocument(int nombreExemplaires) : base(nombreExemplaires)
        {
        }
        #endregion

        #region Methods
        /// <summary>
        /// Ouverture du fichier Word
        /// </summary>
        /// <param name="e">Les arguments de l'événement</param>
        /// <exception cref="InvalidOperationException">Levée lorsqu'il se produit une erreur lors de l'ouverture</exception>
        protected override void OnDocumentOpening(EventArgs e)
        {
            LoadingDocumentsInteropEventArgs args = new LoadingDocumentsInteropEventArgs();
            OnLoadingDocuments(args);

            string message;
            // A missing or non-existent template throws before Word is started. These exceptions
            // are outside the try, so they reach the caller.
            if (string.IsNullOrEmpty(args.ModeleFileName))
            {
                message = CB_Objets_Editions.BaseWordInteropDocument_OnDocumentOpening_NoFileFoundForModel.ToFormatInvariant(GetType().ToString());
                throw new InvalidOperationException(message);
            }
            if (File.Exists(args.ModeleFileName))
            {
                DocumentFileName = args.ModeleFileName;
            }
            else
            {
                message = CB_Objets_Editions.BaseWordInteropDocument_OnDocumentOpening_FileNotFound.ToFormatInvariant(args.ModeleFileName, GetType().ToString());
                throw new InvalidOperationException(message);
            }

            try
            {
                _wordApp = Office.Interop.WordApplication.NewInstance();
                // Reports failure if no instance was returned or if it is not running. That
                // exception is caught below and puts the document into the error state.
                if ((_wordApp == null)
                    ||
                        (!_wordApp.IsRunning))
                {
                    throw new InvalidOperationException(CB_Objets_Editions.BaseWordInteropDocument_OpenDocument_WordAppNotLoaded);
                }

                base.OnDocumentOpening(e);
                // A null document from OpenDocument puts the document into the error state, with
                // no exception and no open event.
                SetWordDocument(_wordApp.OpenDocument(DocumentFileName));
                if (WordDocument == null)
                {
                    // Erreur lors de l'ouverture du document
                    SetDocumentErrorState();
                }
                else
                {
                    SetState(DocumentState.WaitingData);
                    OnDocumentOpened(EventArgs.Empty);
                }
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                SetDocumentErrorState();
            }
        }

        /// <summary>
        /// Fermeture du fichier Word
        /// </summary>
        /// <param name="e">Les arguments de l'événement</param>
        protected override void OnDocumentClosing(EventArgs e)
        {
            // The base closing event is raised before Word closes the document. Handlers therefore
            // still see it open.
            base.OnDocumentClosing(EventArgs.Empty);
            try
            {
                if (WordDocument != null)
                {
                    // Close comes before Dispose so Word releases the file. Clearing the reference
                    // then lets a repeated close skip this step.
                    WordDocument.Close();
                    WordDocument.Dispose();
                    SetWordDocument(null);
                }

                SetState(DocumentState.Closed);
                OnDocumentClosed(EventArgs.Empty);
            }
            catch (Office.Interop.ComInteropException ex)
            {
                UserMessage.MessageException(ex);
            }
        }

        /// <summary>
        /// Libération des ressources utilisées par l'objet <see cref="BaseWordInteropDocument{TEntity}"/>.
        /// </summary>
        /// <param name="disposing">
        /// Indique si un événement <b>Dispose</b> a été invoqué.<br/>
        /// Pour une <see langword="true"/>, les ressources natives et gérées sont libérées ; pour une valeur <see langword="false"/>, seules les ressources natives sont libérées.<br/>
        /// Remarque : cette méthode est appelée par le code de votre méthode <b>Dispose</b> ou par le finalizer.
        /// </param>
        protected override void Dispose(bool disposing)
        {
            // The Word instance is shared with the mail merge, which quits it: it is not released here.
            base.Dispose(disposing);
        }
        #endregion
    }
}
