using System;
using System.IO;
using GallaTor.Objets.Core;
using GallaTor.Office;
using GallaTor.UI.Core;
using GallaTor.Config;
using Resources = GallaTor.Objets.Editions.Resources;



namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Document Word quelconque
    /// </summary>
    public abstract class BaseWordDocument<TEntity, TDocument>
        : BaseDocument<TEntity>, IWordEditionDocument, IDisposable
        where TEntity : BaseEntity
        where TDocument : IWordDocument
    {
        #region Fields
        private bool _disposedValue;
        #endregion

        #region Evenements
        /// <summary>
        /// Survient lors de l'impression via Word 
        /// </summary>
        public event EventHandler<DocumentEventArgs<TDocument>> DocumentPrint;
        /// <summary>
        /// Survient lors de l'impression via Word 
        /// </summary>
        /// <param name="e">Les arguments de l'événement</param>
        protected virtual void OnDocumentPrint(DocumentEventArgs<TDocument> e)
        {
            DocumentPrint?.Invoke(this, e);
        }

        /// <summary>
        /// Survient lors de l'écriture de données dans le document WORD 
        /// </summary>
        public event EventHandler<DocumentWriteDataEventArgs<TEntity, TDocument>> DocumentBeginWriteData;
        /// <summary>
        /// Survient lors de l'écriture de données dans le document WORD 
        /// </summary>
        /// <param name="e">Les arguments de l'événement</param>
        protected virtual void OnDocumentBeginWriteData(DocumentWriteDataEventArgs<TEntity, TDocument> e)
        {
            DocumentBeginWriteData?.Invoke(this, e);
        }

        /// <summary>
        /// Survient lors de la remise à blanc des données dans le document WORD 
        /// </summary>
        public event EventHandler<DocumentWriteDataEventArgs<TEntity, TDocument>> DocumentResetWrittenData;
        /// <summary>
        /// Survient lors de la remise à blanc de données dans le document WORD 
        /// </summary>
        /// <param name="e">Les arguments de l'événement</param>
        protected virtual void OnDocumentResetWrittenData(DocumentWriteDataEventArgs<TEntity, TDocument> e)
        {
            DocumentResetWrittenData?.Invoke(this, e);
        }
        #endregion

        #region Constructors
        /// <summary>
        /// Crée un nouvel objet de gestion de document WORD de type <see cref="DocumentState.Error"/>
        /// </summary>
        /// <param name="nombreExemplaires">Nombre d'exemplaires du document à imprimer</param>
        protected BaseWordDocument(int nombreExemplaires) : base(nombreExemplaires)
        {
            DocumentFileName = string.Empty;
            // A new document starts with no active Word document and an empty template name until
            // it is opened.
            WordDocument = default;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Type de document
        /// </summary>
        public override DocumentType TypeDocument
        {
            get { return DocumentType.WordDocument; }
        }
        /// <summary>
        /// Nom du fichier de base pour à l'ouverture du document
        /// </summary>
        protected string DocumentFileName { get; set; }

        /// <summary>
        /// Document Word actif
        /// </summary>
        protected TDocument WordDocument { get; private set; }

        /// <summary>
        /// Caractérise si la méthode <see cref="SaveAsWordFile(FileInfo)"/> est supportée
        /// </summary>
        public virtual bool SupportsSaveAsWordFile
        {
            get { return true; }
        }

        /// <summary>
        /// Durée d'attente entre deux tests de demandes d'impression actives
        /// </summary>
        protected virtual int WaitDuration
        {
            get
            {
                // The wait is in milliseconds. It is used both as the polling interval on the
                // print queue and as the fixed pause when the queue is not watched.
                return 500;
            }
        }

        /// <summary>
        /// Durée max d'attente de l'éventuelle absence de demandes d'impression actives
        /// </summary>
        protected virtual int MaxWaitDuration
        {
            get
            {
                // With a 500 ms interval the queue is polled about 120 times, and waiting stops
                // once the total exceeds 60000 ms.
                return 60000;
            }
        }

        /// <summary>
        /// Doit-on attendre que tous les fichiers d'impression soient supprimés de la file d'attente d'impression ?
        /// </summary>
        protected virtual bool WaitOnEmptyPrintPool
        {
            get
            {
                return true;
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Défini le document Word actif
        /// </summary>
        protected void SetWordDocument(TDocument doc)
        {
            WordDocument = doc;
        }

        /// <summary>
        /// Défini la classe <see cref="GallaTor.Office.OpenXml.WordDocument"/> active
        /// </summary>
        /// <param name="templateFile">Le fichier est-il ouvert depuis un fichier modèle (DOTX - Word Template) ?</param>
        /// <param name="useData">Doit-on initialiser les données avec les tentatives précédentes d'écriture ?
        /// En cas de <see langword="null"/>, la méthode renvoie une erreur</param>
        /// 
        [Obsolete("Ne pas utiliser : développement non terminé")]
        protected void SetOpenXmlWordDocument(FileInfo templateFile, bool useData)
        {
            // The wrapper is kept open: it is disposed with this document.
            Office.OpenXml.WordDocument od = new Office.OpenXml.WordDocument(templateFile, useData);
            {
                WordDocument = (TDocument)(object)od;
            }
        }

        /// <summary>
        /// Défini la classe <see cref="GallaTor.Office.Interop.WordDocument"/> active à partir d'un document NetOffice
        /// </summary>
        /// <param name="wordDocument">Document Word</param>
        /// <param name="wordApplication">Application Word</param>
        [CLSCompliant(false)]
        protected void SetInteropWordDocument(NetOffice.WordApi.Document wordDocument, Office.Interop.WordApplication wordApplication)
        {
            // The wrapper is kept open: it is disposed with this document.
            Office.Interop.WordDocument nd = new Office.Interop.WordDocument(wordDocument, wordApplication);
            {
                WordDocument = (TDocument)(object)nd;
            }
        }

        /// <summary>
        /// Ecrit les données "entitydataset" dans les champs du document
        /// en fonction de l'événement <see cref="DocumentWriteDataEventArgs{TEntitySet, TDocument}"/>
        /// </summary>
        /// <param name="dataEntity">Données à exploiter dans le publipostage</param>
        protected override void ProcessWriteDataEditInitiale(TEntity dataEntity)
        {
            try
            {
                // Only InvalidOperationException is caught. It puts the document into the error
                // state instead of propagating. Other exceptions reach the caller.
                DocumentWriteDataEventArgs<TEntity, TDocument> e = new DocumentWriteDataEventArgs<TEntity, TDocument>(dataEntity, WordDocument);
                InternalWriteData(e);
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                SetDocumentErrorState();
            }
        }

        /// <summary>
        /// Ecrit les données "entitydataset" dans les champs du document
        /// en fonction de l'événement <see cref="DocumentWriteDataEventArgs{TEntitySet, TDocument}"/>
        /// </summary>
        /// <param name="dataEntity">Données à exploiter dans le publipostage</param>
        /// <param name="editHistoView">Vue historisée</param>
        protected override void ProcessWriteDataReedition(TEntity dataEntity, IEditHistoView editHistoView)
        {
            try
            {
                DocumentWriteDataEventArgs<TEntity, TDocument> e = new DocumentWriteDataEventArgs<TEntity, TDocument>(dataEntity, WordDocument, editHistoView);
                InternalWriteData(e);
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                SetDocumentErrorState();
            }
        }

        /// <summary>
        /// Ecrit les données "entitydataset" dans les champs du document
        /// en fonction de l'événement <see cref="DocumentWriteDataEventArgs{TEntitySet, TDocument}"/>
        /// </summary>
        /// <param name="dataEntity">Données à exploiter dans le publipostage</param>
        /// <param name="editHisto">L'historique</param>
        protected override void ProcessWriteDataRelance(TEntity dataEntity, IEditHisto editHisto)
        {
            try
            {
                DocumentWriteDataEventArgs<TEntity, TDocument> e = new DocumentWriteDataEventArgs<TEntity, TDocument>(dataEntity, WordDocument, editHisto);
                InternalWriteData(e);
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                SetDocumentErrorState();
            }
        }

        /// <summary> 
        /// Remise à blanc des champs
        /// en fonction de l'événement <see cref="DocumentWriteDataEventArgs{TEntitySet, TDocument}"/>
        /// </summary>
        /// <param name="dataEntity">Données à exploiter dans le publipostage</param>
        protected override void ProcessResetWrittenData(TEntity dataEntity)
        {
            try
            {
                DocumentWriteDataEventArgs<TEntity, TDocument> e = new DocumentWriteDataEventArgs<TEntity, TDocument>(dataEntity, WordDocument);
                // A document that was never opened or is already closed cannot be reset. The
                // exception is caught below and puts the document into the error state.
                if ((State == DocumentState.Error)
                    |
                        (State == DocumentState.Closed))
                {
                    throw new InvalidOperationException(Resources.Editions.BaseWordDocument_ProcessResetWrittenData_ResetDenied);
                }

                // Remise en état du document
                OnDocumentResetWrittenData(e);

                // State changes only if a handler marked the event handled. Without a handler the
                // document keeps its current state.
                if (e.Handled)
                {
                    // Mise à jour de l'état du document
                    SetState(DocumentState.WaitingData);
                    SetDocumentEditMode(ModeEditionDocument.NonDefini);
                }
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                SetDocumentErrorState();
            }
        }

        ///<inheritdoc/>
        public override void Print(string imprimante)
        {
            try
            {
                DocumentEventArgs<TDocument> e = new DocumentEventArgs<TDocument>(WordDocument);
                if ((State == DocumentState.Error)
                    |
                        (State == DocumentState.Closed))
                {
                    throw new InvalidOperationException(Resources.Editions.BaseWordDocument_Print_InvalidOperationException_DocClosedError);
                }

                // A document that is printed or waiting for printing must have its data written
                // again before another print.
                if ((State == DocumentState.PrintBypassed)
                    |
                        (State == DocumentState.Printed))
                {
                    throw new InvalidOperationException(Resources.Editions.BaseWordDocument_Print_InvalidOperationException_DocPrinted);
                }

                if (State == DocumentState.WaitingData)
                {
                    throw new InvalidOperationException(Resources.Editions.BaseWordDocument_Print_InvalidOperationException_DocWaitingData);
                }

                if (State == DocumentState.PrintReady)
                {
                    // Prints NombreExemplaires copies, counting from 1. When that number is zero
                    // or less, nothing is sent, yet the document is still marked printed.
                    for (int i = 1, loopTo = NombreExemplaires; i <= loopTo; i++)
                    {
                        // With printing disabled in the context, the loop runs but sends nothing,
                        // and the state still advances to printed.
                        if (ApplicationContext.PrintingEnabled)
                            {
                            WordDocument.PrintOut(imprimante);

                            if (WaitOnEmptyPrintPool)
                            {
                                using (System.Printing.LocalPrintServer ps = new System.Printing.LocalPrintServer())
                                {

                                    // The default queue is watched, not necessarily the printer
                                    // passed in, so a print to another printer may not wait at
                                    // all.
                                    System.Printing.PrintQueue pq = ps.DefaultPrintQueue;
                                    if (pq is not null)
                                    {
                                        pq.Refresh();
                                        int totalDelayed = 0;
                                        // Waits until the queue is empty or the total wait passes
                                        // MaxWaitDuration. A timeout is not reported as an error.
                                        while (pq.NumberOfJobs > 0)
                                        {

                                            System.Threading.Thread.Sleep(WaitDuration);
                                            pq.Refresh();
                                            totalDelayed += WaitDuration;

                                            // si le nombre maximal de test est dépassé, on casse la boucle
                                            if (totalDelayed > MaxWaitDuration)
                                            {
                                                break;
                                            }
                                        }
                                    }
                                }
                            }
                            else
                            {
                                System.Threading.Thread.Sleep(WaitDuration);
                            }
                        }
                    }

                    OnDocumentPrint(e);
                    SetState(DocumentState.Printed);
                }
                else
                {
                    // States other than PrintReady, such as BypassPrint, only mark the
                    // document as waiting for the end of printing.
                    SetState(DocumentState.PrintBypassed);
                }
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                SetDocumentErrorState();
            }
        }

        ///<inheritdoc/>
        public override void SaveAsPdfFile(FileInfo file)
        {
            if (file == null)
            {
                throw new ArgumentNullException("file");
            }

            // The base is called before the state checks, so its effects happen even when the
            // checks below then fail.
            base.SaveAsPdfFile(file);

            try
            {
                DocumentEventArgs<TDocument> e = new DocumentEventArgs<TDocument>(WordDocument);
                if ((State == DocumentState.Error)
                    |
                        (State == DocumentState.Closed))
                {
                    throw new InvalidOperationException(Resources.Editions.BaseWordDocument_SaveAsPdfFile_InvalidOperationException_DocClosedError);
                }

                if ((State == DocumentState.PrintBypassed)
                    |
                        (State == DocumentState.Printed))
                {
                    throw new InvalidOperationException(Resources.Editions.BaseWordDocument_SaveAsPdfFile_InvalidOperationException_DocPrinted);
                }

                if (State == DocumentState.WaitingData)
                {
                    throw new InvalidOperationException(Resources.Editions.BaseWordDocument_SaveAsPdfFile_InvalidOperationException_DocWaitingData);
                }

                if (State == DocumentState.PrintReady)
                {
                    if (ApplicationContext.PrintingEnabled)
                    {
                        // With printing disabled, no PDF is written, but the print event still
                        // fires and the state becomes printed.
                        WordDocument.ExportAsPdf(file.FullName);
                    }

                    OnDocumentPrint(e);
                    SetState(DocumentState.Printed);
                }
                else
                {
                    SetState(DocumentState.PrintBypassed);
                }
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                SetDocumentErrorState();
            }
        }

        /// <inheritdoc cref="IWordEditionDocument.SaveAsWordFile(FileInfo)"/>
        public void SaveAsWordFile(FileInfo file)
        {
            if (file == null)
            {
                throw new ArgumentNullException("file");
            }
            // When save is unsupported, the call returns silently without changing state.
            if (!SupportsSaveAsWordFile)
            {
                return;
            }

            try
            {
                DocumentEventArgs<TDocument> e = new DocumentEventArgs<TDocument>(WordDocument);
                if ((State == DocumentState.Error)
                    |
                        (State == DocumentState.Closed))
                {
                    throw new InvalidOperationException(Resources.Editions.BaseWordDocument_SaveAsWordFile_InvalidOperationException_DocClosedError);
                }

                if ((State == DocumentState.PrintBypassed)
                    |
                        (State == DocumentState.Printed))
                {
                    throw new InvalidOperationException(Resources.Editions.BaseWordDocument_SaveAsWordFile_InvalidOperationException_DocPrinted);
                }

                if (State == DocumentState.WaitingData)
                {
                    throw new InvalidOperationException(Resources.Editions.BaseWordDocument_SaveAsWordFile_InvalidOperationException_DocWaitingData);
                }

                if (State == DocumentState.PrintReady)
                {
                    if (ApplicationContext.PrintingEnabled)
                    {
                        // With printing disabled, no file is saved, but the print event still
                        // fires and the state becomes printed.
                        WordDocument.SaveAs(file.FullName);
                    }

                    OnDocumentPrint(e);
                    SetState(DocumentState.Printed);
                }
                else
                {
                    SetState(DocumentState.PrintBypassed);
                }
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                SetDocumentErrorState();
            }

        }

        private void InternalWriteData(DocumentWriteDataEventArgs<TEntity, TDocument> e)
        {
            if ((State == DocumentState.Error)
                |
                    (State == DocumentState.Closed))
            {
                throw new InvalidOperationException(Resources.Editions.BaseWordInteropDocument_InternalWriteData_InvalidOperationException_DocClosedError);
            }

            if ((State == DocumentState.PrintBypassed)
                |
                    (State == DocumentState.Printed))
            {
                throw new InvalidOperationException(Resources.Editions.BaseWordInteropDocument_InternalWriteData_InvalidOperationException_DocPrinted);
            }

            // Data already written or cancelled is reset first, so writing again never stacks onto
            // old field values.
            if ((State == DocumentState.PrintReady)
                |
                    (State == DocumentState.BypassPrint))
            {
                ProcessResetWrittenData(e.DataEntity);
            }

            OnDocumentBeginWriteData(e);

            // State changes only when a handler marks the event handled. A cancelled write leaves
            // the document in BypassPrint, which is not printable.
            if (e.Handled)
            {
                // Mise à jour de l'état du document
                SetDocumentEditMode(e.ModeEdition);
                if (e.Cancel)
                {
                    SetState(DocumentState.BypassPrint);
                }
                else
                {
                    SetState(DocumentState.PrintReady);
                }
            }
        }

        /// <summary>
        /// Libération des ressources utilisées par l'objet <see cref="BaseWordDocument{TEntity, TDocument}"/>.
        /// </summary>
        /// <param name="disposing">
        /// Indique si un événement <b>Dispose</b> a été invoqué.<br/>
        /// Pour une <see langword="true"/>, les ressources natives et gérées sont libérées ; pour une valeur <see langword="false"/>, seules les ressources natives sont libérées.<br/>
        /// Remarque : cette méthode est appelée par le code de votre méthode <b>Dispose</b> ou par le finalizer.
        /// </param>
        protected virtual void Dispose(bool disposing)
        {
            if (!_disposedValue)
            {
                if (disposing)
                {
                    // The document is released only when disposing explicitly, never from a
                    // finalizer.
                    if (WordDocument is not null)
                    {
                        WordDocument.Dispose();
                    }
                }

                _disposedValue = true;
            }
        }

        /// <summary>
        /// Libération des ressources utilisées par l'objet <see cref="BaseWordDocument{TEntity, TDocument}"/>.
        /// </summary>
        public void Dispose()
        {
            // Ne modifiez pas ce code. Placez le code de nettoyage dans la méthode 'Dispose(bool disposing)'
            Dispose(disposing: true);
            GC.SuppressFinalize(this);
        }
        #endregion
    }
}
