namespace GallaTor.Objets.Editions
{
    using GallaTor.Config;
    using GallaTor.Objets.Core;
    using GallaTor.UI.Core;
    using System;
    using System.IO;

    /// <summary>
    /// Décrit un document réalisé à partir d'un état .Net Framework.
    /// </summary>
    /// <typeparam name="TEntity">Le type de données associé au document.</typeparam>
    public abstract class BaseEtatDocument<TEntity> : BaseDocument<TEntity>
        where TEntity : BaseEntity
    {
        #region Private fields
        /// <summary>
        /// Owned by this document: set from the InitializingEtat handler on opening, disposed and
        /// cleared on closing. Every write, print and PDF path uses it, so it must be non-null from
        /// opening onward.
        /// </summary>
        private BaseEtat _etat;
        #endregion Private fields

        #region Constructors
        /// <summary>
        /// Initialise une instance de <b>BaseEtatDocument</b>
        /// </summary>
        /// <param name="nombreExemplaires">Le nombre d'exemplaires à imprimer.</param>
        protected BaseEtatDocument(int nombreExemplaires)
            : base(nombreExemplaires)
        {
        }
        #endregion Constructors

        #region IPublipostageDotNet members
        #region Events
        /// <summary>
        /// Evènement déclenché lorsque le document a été imprimé.
        /// Si les méthodes OnDocumentPrint sont réalisées, l'évènement correspondant est bien déclenché.
        /// </summary>
        public event EventHandler<EtatEventArgs> DocumentPrint;

        /// <summary>
        /// Méthode appelée lorsque l'impression du document est réalisée.
        /// Cette méthode doit être appelée par les méthodes Print et SaveAsPdfFile
        /// lorsqu'elles peuvent exécuter ces tâches.
        /// </summary>
        /// <param name="e">Pas d'informations d'impression à transmettre.</param>
        protected virtual void OnDocumentPrint(EtatEventArgs e)
        {
            DocumentPrint?.Invoke(this, e);
        }

        /// <summary>
        /// Evènement déclenché pour initier l'écriture des données de la poupée associée au document.
        /// </summary>
        public event EventHandler<EtatWriteDataEventArgs<TEntity>> EtatBeginWriteData;

        /// <summary>
        /// Méthode appelée avant d'écrire les données liées à la poupée associée au document.
        /// Le client notifie l'état (PublipostageWord ou PublipostageDotNet) 
        /// des données de la poupée.
        /// </summary>
        /// <param name="e">Permet d'assigner les données du document.</param>
        protected virtual void OnEtatBeginWriteData(EtatWriteDataEventArgs<TEntity> e)
        {
            EtatBeginWriteData?.Invoke(this, e);
        }

        /// <summary>
        /// Evènement déclenché pour réinitialiser les données du document dans
        /// le mode de relance.
        /// </summary>
        public event EventHandler<EtatWriteDataEventArgs<TEntity>> EtatResetWrittenData;

        /// <summary>
        /// Méthode appelée avant de réinitialiser les données liées à la poupée
        /// associée au document.
        /// Le client notifie l'état (PublipostageWord ou PublipostageDotNet) 
        /// des données de la poupée.
        /// </summary>
        /// <param name="e">Permet d'assigner les données du document.</param>
        protected virtual void OnEtatResetWrittenData(EtatWriteDataEventArgs<TEntity> e)
        {
            EtatResetWrittenData?.Invoke(this, e);
        }

        /// <summary>
        /// Evènement déclenché pour initialiser l'état (PublipostageWord ou PublipostageDotNet) 
        /// du document.
        /// </summary>
        public event EventHandler<InitializingEtatEventArgs> InitializingEtat;

        /// <summary>
        /// Méthode appelée pour initialiser l'état (PublipostageWord ou PublipostageDotNet) 
        /// du document.
        /// </summary>
        /// <param name="e">Permet d'assigner l'état (PublipostageWord ou PublipostageDotNet) du document.</param>
        protected virtual void OnInitializingEtat(InitializingEtatEventArgs e)
        {
            InitializingEtat?.Invoke(this, e);
        }
        #endregion Events
        #endregion IPublipostageDotNet members

        #region IEditionInDatabase members
        /// <summary>
        /// Indique le type du document.
        /// </summary>
        public override DocumentType TypeDocument => DocumentType.EtatDotNet;
        #endregion IEditionInDatabase members

        #region Protected properties
        /// <summary>
        /// La chaîne de caractères identifiant une nouvelle ligne.
        /// </summary>
        protected string RC => Environment.NewLine;
        #endregion Protected properties

        #region BaseDocument overrides
        /// <summary>
        /// Initialise la poupée de données.
        /// </summary>
        /// <param name="e">Passage des arguments reçus par l'évènement appelant.</param>
        protected override void OnDocumentOpening(EventArgs e)
        {
            base.OnDocumentOpening(e);

            // Déclenchemnet de l'évènement InitializingEtat
            InitializingEtatEventArgs evo = new InitializingEtatEventArgs(null);
            // Handlers must assign an état on the arguments; the arguments start with null, so a
            // document with no handler ends up in the error state.
            OnInitializingEtat(evo);

            // Assignation de l'état
            _etat = evo.Etat;
            if (_etat == null)
            {
                // Opening stops here without reaching WaitingData, so every later write, print or
                // save finds the Error state and is refused.
                SetDocumentErrorState();
                return;
            }

            // Validation des états atteints
            SetState(DocumentState.WaitingData);

            // Signals that opening is complete, and only once the document has reached
            // WaitingData.
            base.OnDocumentOpened(EventArgs.Empty);
        }

        /// <summary>
        /// Cette méthode est appelée lorsque l'on souhaite fermer le document.
        /// </summary>
        /// <param name="e">Passage des arguments reçus par l'évènement appelant.</param>
        protected override void OnDocumentClosing(EventArgs e)
        {
            base.OnDocumentClosing(EventArgs.Empty);

            // Attention RAZ du document
            if (_etat != null)
            {
                // Disposed before the state becomes Closed so the état is never left alive on a
                // closed document; clearing the field makes a second close skip this block.
                _etat.Dispose();
                _etat = null;
            }

            // Validation des états atteints
            SetState(DocumentState.Closed);

            // Closing ends by raising the closed notification of the base class.
            base.OnDocumentClosed(EventArgs.Empty);
        }

        /// <summary>
        /// Ecrit les données dans le document dans le mode d'édition : EditionPonctuelle ou EditionMasse.
        /// </summary>
        /// <param name="dataEntity">Les données représentées sous forme d'entités.</param>
        protected override void ProcessWriteDataEditInitiale(TEntity dataEntity)
        {
            try
            {
                // Initial edition carries no history; the Reedition and Relance variants below
                // pass the history view or entity to the handler instead.
                var evt = new EtatWriteDataEventArgs<TEntity>(dataEntity, _etat);
                InternalWriteData(evt);
            }
            catch (InvalidOperationException ex)
            {
                // Every refusal raised as InvalidOperationException is shown to the user and then
                // turns the document to Error, which is final for this class: writes, resets,
                // prints and saves all refuse that state.
                UserMessage.MessageException(ex);
                SetDocumentErrorState();
            }
        }

        /// <summary>
        /// Ecrit les données dans le document dans le mode d'édition : Reedition.
        /// </summary>
        /// <param name="dataEntity">Les données représentées sous forme d'entités.</param>
        /// <param name="editHistoView">La vue contenant les enregistrements dont on veut une réédition.</param>
        protected override void ProcessWriteDataReedition(TEntity dataEntity, IEditHistoView editHistoView)
        {
            try
            {
                var evt = new EtatWriteDataEventArgs<TEntity>(dataEntity, _etat, editHistoView);
                InternalWriteData(evt);
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                SetDocumentErrorState();
            }
        }

        /// <summary>
        /// Ecrit les données dans le document dans le mode d'édition : Relance.
        /// </summary>
        /// <param name="dataEntity">Les données représentées sous forme d'entités.</param>
        /// <param name="editHisto">L'entité Edition auquel la réédition est rattachée.</param>
        protected override void ProcessWriteDataRelance(TEntity dataEntity, IEditHisto editHisto)
        {
            try
            {
                var evt = new EtatWriteDataEventArgs<TEntity>(dataEntity, _etat, editHisto);
                InternalWriteData(evt);
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                SetDocumentErrorState();
            }
        }

        /// <summary>
        /// Efface les données écrites dans le document.
        /// </summary>
        /// <param name="dataEntity">Les données représentées sous forme d'entités.</param>
        protected override void ProcessResetWrittenData(TEntity dataEntity)
        {
            try
            {
                // The arguments are built before the state check, so a refused reset still creates
                // them but never raises the event.
                var evt = new EtatWriteDataEventArgs<TEntity>(dataEntity, _etat);

                // Attention : RAZ de la poupée impossible si état Closed ou Error
                if (this.State == DocumentState.Closed | this.State == DocumentState.Error)
                {
                    throw new InvalidOperationException(CB_Objets_Editions.BaseEtatDocument_ResetWrittenData_ResetDenied);
                }

                // Déclenchement de l'évènement
                OnEtatResetWrittenData(evt);

                // Without a handler marking the reset as handled, the state and edit mode stay as
                // they were.
                if (evt.Handled)
                {
                    // Validation des états atteints
                    SetState(DocumentState.WaitingData);
                    // After a handled reset the document is back to WaitingData with no edit mode,
                    // as just after opening.
                    SetDocumentEditMode(ModeEditionDocument.NonDefini);
                }
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                SetDocumentErrorState();
            }
        }

        /// <summary>
        /// Imprime le document.
        /// </summary>
        /// <param name="imprimante">Le nom de l'imprimante sur laquelle imprimer. Si nulle, l'imprimante par défaut du système est sélectionnée.</param>
        public override void Print(string imprimante)
        {
            try
            {
                // The arguments wrap the current état; they are only passed on once the copies
                // have been sent.
                EtatEventArgs evt = new EtatEventArgs(_etat);

                // Attention : impression d'un document sorti jusqu'à la limite document fermé
                if (this.State == DocumentState.Closed | this.State == DocumentState.Error)
                {
                    throw new InvalidOperationException(CB_Objets_Editions.BaseEtatDocument_Print_InvalidOperationException_DocClosedError);
                }

                // Attention : impression d'un document déjà imprimé
                if (this.State == DocumentState.Printed | this.State == DocumentState.PrintBypassed)
                {
                    throw new InvalidOperationException(CB_Objets_Editions.BaseEtatDocument_Print_InvalidOperationException_DocPrinted);
                }

                // Attention : impression d'un document en attente de données
                if (this.State == DocumentState.WaitingData)
                {
                    throw new InvalidOperationException(CB_Objets_Editions.BaseEtatDocument_Print_InvalidOperationException_DocWaitingData);
                }

                // Only PrintReady prints. The only other state that gets past the checks above
                // (BypassPrint, set when a handler cancels) is marked PrintBypassed with nothing
                // sent, so the group still counts it as done.
                if (this.State == DocumentState.PrintReady)
                {
                    // One print job per copy, 1 to NombreExemplaires inclusive: with 3 copies,
                    // three jobs go out; with 0 copies, none go out but the document is still
                    // marked Printed.
                    for (int i = 1; i <= this.NombreExemplaires; i++)
                    {
                        // When printing is disabled in the application context, nothing reaches
                        // the printer, yet the event fires and the state becomes Printed as if it
                        // had.
                        if (ApplicationContext.PrintingEnabled)
                        {
                            _etat.SelectionneImprimante(imprimante);
                            _etat.Imprimer();
                        }
                    }

                    // Raised after all copies and before the state changes, so handlers still see
                    // PrintReady.
                    OnDocumentPrint(evt);

                    // Validation des états atteints
                    SetState(DocumentState.Printed);
                }
                else
                {
                    // Validation des états atteints
                    SetState(DocumentState.PrintBypassed);
                }
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                SetDocumentErrorState();
            }
        }

        /// <summary>
        /// Copie le document dans un fichier PDF.
        /// </summary>
        /// <param name="file">Le fichier PDF de destination. Si le fichier existe, il est écrasé.</param>
        public override void SaveAsPdfFile(FileInfo file)
        {
            // Checked before the base call and outside the try block, so a null file throws to the
            // caller instead of putting the document in error.
            if (file == null)
            {
                throw new ArgumentNullException(nameof(file));
            }

            // The base class processing runs first, before any of the state checks below.
            base.SaveAsPdfFile(file);

            try
            {
                EtatEventArgs evt = new EtatEventArgs(_etat);

                // Attention : impression d'un document sorti jusqu'à la limite document fermé
                if (this.State == DocumentState.Closed | this.State == DocumentState.Error)
                {
                    throw new InvalidOperationException(CB_Objets_Editions.BaseEtatDocument_SaveAsPdfFile_InvalidOperationException_DocClosedError);
                }

                // Attention : impression d'un document déjà imprimé
                if (this.State == DocumentState.Printed | this.State == DocumentState.PrintBypassed)
                {
                    throw new InvalidOperationException(CB_Objets_Editions.BaseEtatDocument_SaveAsPdfFile_InvalidOperationException_DocPrinted);
                }

                // Attention : impression d'un document en attente de données
                if (this.State == DocumentState.WaitingData)
                {
                    throw new InvalidOperationException(CB_Objets_Editions.BaseEtatDocument_SaveAsPdfFile_InvalidOperationException_DocWaitingData);
                }

                // Same state rules as Print, but the PDF is written once, so the target file holds
                // a single copy.
                if (this.State == DocumentState.PrintReady)
                {
                    // N'imprime qu'une fois qqsoit NombreExemplaires
                    if (ApplicationContext.PrintingEnabled)
                    {
                        // Written to the full path of the file; per the parameter documentation an
                        // existing file is overwritten.
                        _etat.ImprimerPdf(file.FullName);
                    }

                    OnDocumentPrint(evt);

                    // Validation des états atteints
                    SetState(DocumentState.Printed);
                }
                else
                {
                    // Validation des états atteints
                    SetState(DocumentState.PrintBypassed);
                }
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                SetDocumentErrorState();
            }
        }
        #endregion BaseDocument overrides

        #region Private methods
        /// <summary>
        /// Ecrit les données dans le document dans les modes d'édition standards ou en mode édition masse.
        /// </summary>
        /// <param name="e">Les paramètres d'édition des données.</param>
        private void InternalWriteData(EtatWriteDataEventArgs<TEntity> e)
        {
            // Attention : écriture des données impossibles si état Closed ou Error
            if (this.State == DocumentState.Closed | this.State == DocumentState.Error)
            {
                // Thrown here and caught by the calling ProcessWriteData method, which shows it
                // and moves to Error.
                throw new InvalidOperationException(CB_Objets_Editions.BaseEtatDocument_InternalWriteData_InvalidOperationException_DocClosedError);
            }

            // Attention : écriture des données impossibles si état Print
            if (this.State == DocumentState.Printed | this.State == DocumentState.PrintBypassed)
            {
                throw new InvalidOperationException(CB_Objets_Editions.BaseEtatDocument_InternalWriteData_InvalidOperationException_DocPrinted);
            }

            // Si le document était déjà prêt à l'impression, mais que l'on vient pour le modifier, 
            // on reset son état
            if (this.State == DocumentState.PrintReady | this.State == DocumentState.BypassPrint)
            {
                // Writing over a document that is already ready first clears its data back to
                // WaitingData, so a second write replaces the data and never stacks onto the
                // first.
                ResetWrittenData(e.DataEntity);
            }

            // Déclenchemnet de l'évènement EtatBeginWriteData
            OnEtatBeginWriteData(e);

            // If no handler marks the write as handled, the document stays in its current state
            // (WaitingData after a reset), which the group reads as a failure.
            if (e.Handled)
            {
                // Indication du mode d'édition
                SetDocumentEditMode(e.ModeEdition);

                // Cancel means the handler chose to skip this document: it becomes BypassPrint and
                // Print later marks it PrintBypassed instead of printing.
                if (e.Cancel)
                {
                    // Validation des états atteints
                    SetState(DocumentState.BypassPrint);
                }
                else
                {
                    // Validation des états atteints
                    SetState(DocumentState.PrintReady);
                }
            }
        }
        #endregion Private methods
    }
}
