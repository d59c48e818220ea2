using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;

using GallaTor.Extensions;
using GallaTor.UI.Core;
using GallaTor.Config;
using GallaTor.Objets.Core;
using IxviTra_Editions = GallaTor.Objets.Editions.CB_Objets_Editions;

namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Publi-postage de base
    /// </summary>
    public abstract class BasePublipostage<TEntity> : UIComplientObject, IBasePublipostage, IUserInterfaceComplientEvents, ICapaciteEdition, ICapaciteGroupeDocument where TEntity : DataEntity
    {
        /// <summary>
        /// Base for batch letter printing of entities of type TEntity. It keeps three separate
        /// lists: entities to print (Items), printed records awaiting a reply, and printed records
        /// to send reminders for. Each list has its own selection state, and the reminder list has
        /// its own selection mode.
        /// </summary>
        private IDataEntityCollection _attenteReponseItems;
        private IDataEntityCollection _relanceItems;
        private ModeEdition _relanceItemSelectionMode;
        private int _nbValidatedReponse;

        #region " - - - Abstract properties - - - "

        public abstract bool HasReedition { get; }

        /// <summary>
        /// Retourne le code modele
        /// </summary>
        public abstract int CodeModele { get; }

        public abstract bool ShowInList { get; }

        /// <summary>
        /// Retourne le titre de la publipostage
        /// Peut contenit le code/libelle du model
        /// </summary>
        public abstract string Titre { get; }

        public abstract bool CanEditMasse { get; }

        public abstract bool CanEditPonctuelle { get; }

        public abstract bool CanEditRelance { get; }

        public abstract bool CanSuiviReponse { get; }
        
        protected abstract bool AllowChooseDocuments { get; }
        #endregion

        #region " - - - Abstract methods - - - "

        /// <summary>
        /// Charge l'entité correspondant à un élément historisé
        /// </summary>
        /// <param name="edit">Elément historisé</param>
        protected abstract TEntity LoadEntity(IEditHisto edit);

        /// <summary>
        /// Enregistre en base un élément historisé
        /// </summary>
        /// <param name="edit">Elément historisé</param>
        protected abstract bool UpdateEditToDatabase(IEditHistoView edit);
        #endregion

        #region " - - - Virtual properties - - - "

        /// <summary>
        /// Retourne vrai si l'entité est archivée.
        /// </summary>
        public virtual bool EstArchive { get { return false; } }

        /// <summary>
        /// Retourne le délai d'attente entre le traitement de chaque élement
        /// </summary>
        protected virtual int DureeAttenteEntreElements { get { return 0; } }

        protected virtual bool OpenDocumentOnEachElement { get { return false; } }

        protected virtual bool OpenExternalApplicationOnEachElement { get { return false; } }
        #endregion

        /// Raised before the loading of group document in method @see #Print(bool,bool)
        public event EventHandler<LoadingGroupeDocumentsEventArgs<TEntity>> LoadingGroupeDocuments;
        protected virtual void OnLoadingGroupeDocuments(LoadingGroupeDocumentsEventArgs<TEntity> e)
        {
            if (LoadingGroupeDocuments != null)
            {
                LoadingGroupeDocuments(this, e);
            }
        }

        #region " - - - Type - - - "

        public Type ClassType
        {
            // base.GetType() still returns the runtime type of the concrete subclass, not this
            // base class.
            get { return base.GetType(); }
        }

        #endregion


        #region " - - - Constructor - - - "

        /// <summary>
        /// The selection mode starts undefined, so the first single add or bulk search decides
        /// which kind of list this becomes.
        /// </summary>
        protected BasePublipostage()
        {
            this.Groups = new GroupeDocumentDictionary<TEntity>();
            this.Items = DataEntityCollection<TEntity>.NewInstance();
            this.ItemSelectionMode = ModeEdition.NonDefini;

            this._attenteReponseItems = DataEntityCollection<BaseEditHistoView>.NewInstance();
            // The reminder list holds history records, and its selection mode starts at the enum
            // default until a search or add sets it.
            this._relanceItems = DataEntityCollection<BaseEditHisto>.NewInstance();
            this.AvecSuiviReponse = false;

        }

        #endregion


        #region " - - - Public properties - - - "

        /// <summary>
        /// Retourne le type de l'entité publipostée
        /// </summary>
        public Type BaseEntityType
        {
            get { return typeof(TEntity); }
        }

        /// <summary>
        /// Retourne la totalité des entités utilisées pour ce publipostage
        /// </summary>
        public DataEntityCollection<TEntity> Items
        {
            get; private set;
        }

        /// <summary>
        /// Retourne la totalité des entités utilisées pour ce publipostage
        /// </summary>
        public IEntityCollection UntypedItems
        {
            get { return this.Items; }
        }

        /// <summary>
        /// Retourne le mode de sélection des données
        /// </summary>
        public ModeEdition ItemSelectionMode
        {
            get; private set;
        }

        /// <summary>
        /// Retourne le nombre d'entités sélectionnées pour ce publipostage
        /// </summary>
        public Int32 NombreTotalSelectionne { get { return this.Items.NombreTotalSelectionne; } }

        /// <summary>
        /// Retourne le nombre total d'entités pour ce publipostage
        /// </summary>
        public Int32 NombreTotal { get { return this.Items.Count; } }

        /// <summary>
        /// Retourne la totalité des entités utilisées pour ce publipostage
        /// </summary>
        public IEntityCollection UntypedAttenteReponseItems
        {
            get { return this._attenteReponseItems; }
        }

        /// <summary>
        /// Retourne le nombre d'entités sélectionnées pour ce publipostage
        /// </summary>
        public Int32 NombreTotalAttenteReponseSelectionne { get { return this._attenteReponseItems.NombreTotalSelectionne; } }

        /// <summary>
        /// Retourne le nombre total d'entités pour ce publipostage
        /// </summary>
        public Int32 NombreTotalAttenteReponse { get { return this._attenteReponseItems.Count; } }


        /// <summary>
        /// Retourne la totalité des entités utilisées pour ce publipostage
        /// </summary>
        public IEntityCollection UntypdedRelanceItems
        {
            get { return this._relanceItems; }
        }

        /// <summary>
        /// Retourne le nombre d'entités sélectionnées pour ce publipostage
        /// </summary>
        public Int32 NombreTotalRelanceSelectionne { get { return this._relanceItems.NombreTotalSelectionne; } }

        /// <summary>
        /// Retourne le nombre total d'entités pour ce publipostage
        /// </summary>
        public Int32 NombreTotalRelance { get { return this._relanceItems.Count; } }
        #endregion


        #region " - - - Protected properties - - - "

        protected int NombreDocuments { get; private set; }

        protected GroupeDocumentDictionary<TEntity> Groups { get; private set; }
        #endregion


        #region " - - - Events - - - "

        /// <summary>
        /// Evènement levé avant le traitement des entités
        /// </summary>
        public event EventHandler PrintInitializing;
        protected virtual void OnPrintInitializing(EventArgs e)
        {
            if (this.PrintInitializing != null) this.PrintInitializing(this, e);
        }

        /// <summary>
        /// Evènement levé au démarrage du traitement des entités
        /// </summary>
        public event EventHandler PrintStarted;
        protected virtual void OnPrintStarted(EventArgs e)
        {
            this.PrintStarted?.Invoke(this, e);
        }

        /// <summary>
        /// Evènement levé lors du traitement d'une entité
        /// </summary>
        public event EventHandler<EntityEventArgs<TEntity>> RecordPrinted;
        protected virtual void OnRecordPrinted(EntityEventArgs<TEntity> e)
        {
            this.RecordPrinted?.Invoke(this, e);
        }

        /// <summary>
        /// Evènement lévé à la fermeture du traitement des entités
        /// </summary>
        public event EventHandler PrintFinished;
        protected virtual void OnPrintFinished(EventArgs e)
        {
            this.PrintFinished?.Invoke(this, e);
        }
        #endregion


        #region " - - - Public Read only properties - - - "

        /// <summary>
        /// Retourne une booléen indiquant si une opération d'édition est en cours.
        /// </summary>
        public Boolean IsPrinting { get; private set; }
        protected void SetIsPrinting(bool value)
        {
            this.IsPrinting = value;
        }

        public Int32 NombreElementPrinted { get; private set; }
        protected void SetNombreElementPrinted(Int32 value)
        {
            this.NombreElementPrinted = value;
        }

        public Int32 NombreElementProcessed { get; private set; }
        protected void SetNombreElementProcessed(Int32 value)
        {
            this.NombreElementProcessed = value;
        }
        #endregion


        #region " - - - Public methods - - - "


        #region " - - - Edition by collection Items - - - "

        public void Print()
        {
            Print(true, true);
        }

        public void Print(Boolean bHistoriser)
        {
            Print(bHistoriser, true);
        }

        /// <summary>
        /// Edition des documents des entités sélectionnées
        /// </summary>
        /// <param name="bHistoriser">Historisation des entités ?</param>
        /// <param name="bAllowChooseDocuments">permet de choisir les types de documents à imprimer</param>
        public void Print(Boolean bHistoriser, Boolean bAllowChooseDocuments)
        {
            Print(bHistoriser, bAllowChooseDocuments, null);
        }

        /// <summary>
        /// Edition des documents des entités sélectionnées
        /// </summary>
        /// <param name="bHistoriser">Historisation des entités ?</param>
        /// <param name="bAllowChooseDocuments">permet de choisir les types de documents à imprimer</param>
        /// <param name="ePrinter">parametre venant dun appel externe pour la gestion des impréssions dans l'ordre multisociétés</param>
        public void Print(Boolean bHistoriser, Boolean bAllowChooseDocuments, ChoosePrinterEventArgs ePrinter)
        {
            // Archived records are never printed. No events are raised and no message is shown.
            if (this.EstArchive) return;
            // Only an empty Items list returns early. A non-empty list with nothing selected still
            // loads groups and asks for a printer before printing nothing.
            if (this.Items.Count == 0) return;

            this.ParentStatusSetInfo(FormIcons.Sablier, IxviTra_Editions.BasePublipostage_Print_InitialisationPublipostage);
            this.OnPrintInitializing(EventArgs.Empty);
            try
            {
                // LoadGroups throws ArgumentException for an undefined mode and
                // InvalidOperationException when no subscriber supplies groups. Both are shown to
                // the user and end the call before any event other than PrintInitializing.
                this.LoadGroups(ModeEditionDocument.EditInitiale);
            }
            catch (ArgumentException ex)
            {
                UserMessage.MessageException(ex);
                return;
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                return;
            }

            ChoosePrinterEventArgs e;
            if (ePrinter == null)
            {
                // On nomme le paramètre passé par rapport au type du parametre créé ulterieurement
                e = new ChoosePrinterEventArgs();

                this.ParentStatusSetInfo(FormIcons.Imprime, IxviTra_Editions.BasePublipostage_Print_ChoixImprimante);
                this.PromptUserBeforePrinterChoice(ModeEditionDocument.EditInitiale);
                this.ParentChoosePrinterUI(e);
            }
            else
            {
                e = ePrinter;
            }

            // A handler must mark the printer choice as handled. Without a printer-choice UI
            // attached, printing throws here instead of silently doing nothing.
            if (!e.Handled) throw new NotImplementedException(IxviTra_Editions.BasePublipostage_Print_ChoixImprimante_NotImplementedException);
            // Fin skips CloseDocuments and CloseExternalApplicationAfterPrint because nothing was
            // opened yet. The finishing events and UI reset still run.
            if (e.CancelPrint) goto Fin;
            // The document chooser is shown only when the caller allows it, the subclass allows
            // it, and more than one document is loaded. If the user cancels, or unchecks
            // everything, printing stops.
            if ((bAllowChooseDocuments & (this.NombreDocuments > 1) & this.AllowChooseDocuments) && !this.ChooseDocuments()) goto Fin;
            this.ParentCursorSetHourglass();

            // The external application is opened before the documents. If either step fails, the
            // method jumps to Fin, and OpenDocuments has already closed any documents it had
            // partly opened.
            if (!this.OpenExternalApplicationBeforePrint(e, true)) goto Fin;
            if (!this.OpenDocuments(true)) goto Fin;

            // IsPrinting is set only from this point on. While it is true, ClearItems and
            // ClearRelanceItems do nothing, so event handlers cannot replace the lists being
            // printed.
            this.IsPrinting = true;
            Int32 counter = 0;
            this.NombreElementPrinted = 0;
            this.NombreElementProcessed = 0;

            // The selected items are copied into a queue before the loop because each processed
            // entity is removed from Items inside the loop. Enumerating Items directly while
            // removing from it would break the iteration.
            Queue<TEntity> queue = new Queue<TEntity>(this.Items.SelectedItems);

            #region " - - - Standard printing - - - "

            this.OnPrintStarted(EventArgs.Empty);
            this.ParentStatusSetInfo(FormIcons.Imprime, IxviTra_Editions.BasePublipostage_Print_ImpressionEnCours);
            // An external caller can own the progress count so one bar covers several successive
            // print calls. In that case the bar's maximum is the caller's total and its value is
            // the shared running count in e.NombreProcessed.
            if (e.IsHandlingPrintProgressCount)
                this.ParentProgressBarInitialize(e.NombreTotal); // NombreTotalAavancement
            else
                this.ParentProgressBarInitialize(queue.Count);
            while (queue.Count > 0)
            {
                TEntity entity = queue.Dequeue();
                // Selection is checked again on each item because a RecordPrinted handler can
                // deselect entities that are still queued. A deselected entity is skipped without
                // counting, so the progress bar may stop short of its maximum.
                if (!entity.Selected) continue;

                Int32 nombreDocumentsTotal = 0;
                string statusText = IxviTra_Editions.BasePublipostage_Print_ImpressionEnCours_WithParam.ToFormatInvariant(entity.EntiteMetier);
                this.ParentStatusSetInfo(FormIcons.Imprime, statusText);
                // The groups are handled in three passes: every group receives the entity's data,
                // then every group prints, then every group's data is reset. Any write, print,
                // history or reset failure stops the whole batch, not just this entity.
                foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
                {
                    if (group.WriteDataEditInitiale(entity) == false) goto ErreurOnPrint;
                }
                foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
                {
                    // Print returns -1 on failure. Otherwise it returns the number of documents
                    // produced, and 0 is a valid result, not an error.
                    Int32 nombreDocuments = group.Print(e.NewPrinter);
                    if (nombreDocuments == -1) goto ErreurOnPrint;
                    // History is written only when the caller asks for it and it is enabled
                    // globally. It happens right after each group prints, so a failure in a later
                    // group leaves the earlier groups' history already written.
                    if (bHistoriser & ApplicationContext.HistorisationEnabled)
                        if (group.HistoriserEditionInitiale(entity, this.ItemSelectionMode, this.AvecSuiviReponse) == false) goto ErreurOnPrint;
                    // This counts groups that produced at least one document, not documents. With
                    // 3 groups where only one printed, the total is 1, and the entity still counts
                    // once in NombreElementPrinted.
                    if (nombreDocuments > 0) nombreDocumentsTotal += 1; // Si un fichier au moins a été généré
                }
                foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
                {
                    if (group.ResetWrittenData(entity) == false) goto ErreurOnPrint;
                }

                if (nombreDocumentsTotal > 0) this.NombreElementPrinted += 1;

                counter += 1;
                // NombreProcessed is carried by the event args, so it keeps growing across calls
                // that share the same args object. The local counter restarts at 0 on every call.
                e.NombreProcessed += 1;
                if (e.IsHandlingPrintProgressCount)
                    this.ParentProgressBarSetValue(e.NombreProcessed); // Avancement
                else
                    this.ParentProgressBarSetValue(counter);

                this.NombreElementProcessed += 1;
                // A processed entity is removed from Items. After an error break, only the
                // unprocessed entities remain, so calling Print again resumes instead of
                // reprinting. FindObjectIndexByGuid must find the entity here, because RemoveAt is
                // given its result with no check.
                this.Items.RemoveAt(this.Items.FindObjectIndexByGuid(entity.ObjectId));
                this.OnRecordPrinted(new EntityEventArgs<TEntity>(entity));
                // The default delay of 0 only yields the thread. Subclasses override
                // DureeAttenteEntreElements to pace slow devices.
                Thread.Sleep(this.DureeAttenteEntreElements);


                // On ferme les documents en cours si on doit imprimer un autre élément.
                if (queue.Count > 0) this.ReopenDocuments(e);
                continue;
                ErreurOnPrint:
                UserMessage.MessageCritical(IxviTra_Editions.BasePublipostage_Print_PrintError_Titel, IxviTra_Editions.BasePublipostage_Print_PrintError_Message);
                break;
            }

            #endregion

            this.CloseDocuments(true);
            this.CloseExternalApplicationAfterPrint();
            /** impression finie **/

            Fin:
            if (ePrinter != null)  // on envoie l'etat de l'impression pour le ressortir dans la fonction mere 
            {
                ePrinter.NombreProcessed = e.NombreProcessed;
            }

            // Fin d'impression
            this.ParentStatusSetInfo(FormIcons.Sablier, IxviTra_Editions.BasePublipostage_Print_CloturePublipostage);
            this.OnPrintFinished(EventArgs.Empty);
            this.IsPrinting = false;
            this.ParentCursorSetDefaut();
            this.ParentResetAllStatusInfo();
        }
        #endregion


        #region " - - - Reedit by collection RelanceItems - - - "

        public void Reedition(IEditHistoView edit)
        {
            Reedition(edit, true, null);
        }

        /// <summary>
        /// Relance d'un élément imprimé
        /// </summary>
        /// <param name="edit">IEditHistoView représantant l'élément à ré-imprimer</param>
        /// <param name="bAllowChooseDocuments">permet de choisir les types de documents à imprimer</param>
        public void Reedition(IEditHistoView edit, Boolean bAllowChooseDocuments)
        {
            Reedition(edit, bAllowChooseDocuments, null);
        }

        /// <summary>
        /// Relance d'un élément imprimé
        /// </summary>
        /// <param name="edit">IEditHistoView représantant l'élément à ré-imprimer</param>
        /// <param name="bAllowChooseDocuments">permet de choisir les types de documents à imprimer</param>
        /// <param name="ePrinter">parametre venant dun appel externe pour la gestion des impréssions dans l'ordre multisociétés</param>
        public void Reedition(IEditHistoView edit, Boolean bAllowChooseDocuments, ChoosePrinterEventArgs ePrinter)
        {
            // Reprints a single record from its print history. The entity is loaded from the
            // history record instead of taken from Items, and no history is written for the
            // reprint.
            if (edit == null) throw new ArgumentNullException("edit");

            if (this.EstArchive) return;

            ChoosePrinterEventArgs e = new ChoosePrinterEventArgs();
            this.ParentStatusSetInfo(FormIcons.Sablier, IxviTra_Editions.BasePublipostage_Print_InitialisationPublipostage);
            this.OnPrintInitializing(EventArgs.Empty);

            try
            {
                // Rang 0 marks the initial printing, so it is reprinted with the initial-print
                // document set. Any other rank is a reminder and uses the reminder reprint set.
                if (edit.Rang == 0) this.LoadGroups(ModeEditionDocument.ReeditionEditInitiale);
                else this.LoadGroups(ModeEditionDocument.ReeditionRelance);
            }
            catch (ArgumentException ex)
            {
                UserMessage.MessageException(ex);
                return;
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                return;
            }

            if (ePrinter == null)
            {
                this.ParentStatusSetInfo(FormIcons.Imprime, IxviTra_Editions.BasePublipostage_Print_ChoixImprimante);
                if (edit.Rang == 0)
                    this.PromptUserBeforePrinterChoice(ModeEditionDocument.ReeditionEditInitiale);
                else
                    this.PromptUserBeforePrinterChoice(ModeEditionDocument.ReeditionRelance);
                this.ParentChoosePrinterUI(e);
            }
            else
            {
                e = ePrinter;
            }

            if (!e.Handled) throw new NotImplementedException(IxviTra_Editions.BasePublipostage_Print_ChoixImprimante_NotImplementedException);
            if (e.CancelPrint) goto Fin;
            if ((bAllowChooseDocuments & (this.NombreDocuments > 1) & this.AllowChooseDocuments) && !this.ChooseDocuments()) goto Fin;
            this.ParentCursorSetHourglass();

            if (!this.OpenExternalApplicationBeforePrint(e, true)) goto Fin;
            if (!this.OpenDocuments(true)) goto Fin;

            this.IsPrinting = true;
            Int32 counter = 0;
            this.NombreElementPrinted = 0;
            this.NombreElementProcessed = 0;

            // The pending selected items are counted only to size the progress bar. Only the one
            // entity loaded from edit is printed.
            Queue<TEntity> queue = new Queue<TEntity>(this.Items.SelectedItems);

            #region " - - - Reedit printing - - - "

            this.OnPrintStarted(EventArgs.Empty);
            this.ParentStatusSetInfo(FormIcons.Imprime, IxviTra_Editions.BasePublipostage_Print_ImpressionEnCours);
            if (e.IsHandlingPrintProgressCount)
                this.ParentProgressBarInitialize(e.NombreTotal); // NombreTotalAavancement
            else
                this.ParentProgressBarInitialize(queue.Count);

            Int32 nombreDocumentsTotal = 0;

            // LoadEntity may return null when the record no longer exists. The user then sees two
            // messages: the not-loaded message and the generic print error.
            TEntity entity = this.LoadEntity(edit.EditHisto);
            if (entity == null)
            {
                UserMessage.MessageCritical(IxviTra_Editions.BasePublipostage_Reedition_EntityNotLoaded_Titel, IxviTra_Editions.BasePublipostage_Reedition_EntityNotLoaded_Message.ToFormatInvariant(edit.Id));
                goto ErreurOnPrint;
            }
            string statusText = IxviTra_Editions.BasePublipostage_Print_ImpressionEnCours_WithParam.ToFormatInvariant(entity.EntiteMetier);
            this.ParentStatusSetInfo(FormIcons.Imprime, statusText);

            foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
            {
                if (group.WriteDataReedition(entity, edit) == false) goto ErreurOnPrint;
            }

            foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
            {
                Int32 nombreDocuments = group.Print(e.NewPrinter);
                if (nombreDocuments == -1) goto ErreurOnPrint;
                if (nombreDocuments > 0) nombreDocumentsTotal += 1; // Si un fichier au moins a été généré
            }

            foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
            {
                if (group.ResetWrittenData(entity) == false) goto ErreurOnPrint;
            }

            if (nombreDocumentsTotal > 0) this.NombreElementPrinted += 1;

            counter += 1;
            e.NombreProcessed += 1;
            if (e.IsHandlingPrintProgressCount)
                this.ParentProgressBarSetValue(e.NombreProcessed); // Avancement
            else
                this.ParentProgressBarSetValue(counter);

            this.NombreElementProcessed += 1;

            this.OnRecordPrinted(new EntityEventArgs<TEntity>(entity));
            // Cloture is where both success and failure end up, so the documents opened above are
            // always closed.
            goto Cloture;

            ErreurOnPrint:
            UserMessage.MessageCritical(IxviTra_Editions.BasePublipostage_Print_PrintError_Titel, IxviTra_Editions.BasePublipostage_Print_PrintError_Message);

            Cloture:
            // Fermeture des documents    
            this.CloseDocuments(false);
            this.CloseExternalApplicationAfterPrint();
            /** impression finie **/

            #endregion


            Fin:
            if (ePrinter != null)  // on envoie l'etat de l'impression pour le ressortir dans la fonction mere 
            {
                ePrinter.NombreProcessed = e.NombreProcessed;
            }

            // Fin d'impression
            this.ParentStatusSetInfo(FormIcons.Sablier, IxviTra_Editions.BasePublipostage_Print_CloturePublipostage);
            this.OnPrintFinished(EventArgs.Empty);
            this.IsPrinting = false;
            this.ParentCursorSetDefaut();
            this.ParentResetAllStatusInfo();
        }
        #endregion


        #region " - - - Edition by collection RelanceItems - - - "

        public void PrintRelance()
        {
            PrintRelance(true, true);
        }

        public void PrintRelance(Boolean bHistoriser)
        {
            PrintRelance(bHistoriser, true);
        }

        /// <summary>
        /// Edition des documents des entités sélectionnées
        /// </summary>
        /// <param name="bHistoriser">Historisation des entités ?</param>
        /// <param name="bAllowChooseDocuments">permet de choisir les types de documents à imprimer</param>
        public void PrintRelance(Boolean bHistoriser, Boolean bAllowChooseDocuments)
        {
            PrintRelance(bHistoriser, bAllowChooseDocuments, null);
        }

        /// <summary>
        /// Edition des documents des entités sélectionnées
        /// </summary>
        /// <param name="bHistoriser">Historisation des entités ?</param>
        /// <param name="bAllowChooseDocuments">permet de choisir les types de documents à imprimer</param>
        /// <param name="ePrinter">parametre venant dun appel externe pour la gestion des impréssions dans l'ordre multisociétés</param>
        public void PrintRelance(Boolean bHistoriser, Boolean bAllowChooseDocuments, ChoosePrinterEventArgs ePrinter)
        {
            if (this.EstArchive) return;
            // Unlike Print, this checks the selected count, so an empty selection returns before
            // any prompt.
            if (this._relanceItems.UntypedSelectedItems.Count == 0) return;

            ChoosePrinterEventArgs e = new ChoosePrinterEventArgs();
            this.ParentStatusSetInfo(FormIcons.Sablier, IxviTra_Editions.BasePublipostage_Print_InitialisationPublipostage);
            this.OnPrintInitializing(EventArgs.Empty);

            try
            {
                this.LoadGroups(ModeEditionDocument.Relance);
            }
            catch (ArgumentException ex)
            {
                UserMessage.MessageException(ex);
                return;
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                return;
            }

            if (ePrinter == null)
            {
                this.ParentStatusSetInfo(FormIcons.Imprime, IxviTra_Editions.BasePublipostage_Print_ChoixImprimante);
                this.PromptUserBeforePrinterChoice(ModeEditionDocument.Relance);
                this.ParentChoosePrinterUI(e);
            }
            else
            {
                e = ePrinter;
            }

            if (!e.Handled) throw new NotImplementedException(IxviTra_Editions.BasePublipostage_Print_ChoixImprimante_NotImplementedException);

            if (e.CancelPrint) goto Fin;
            if ((bAllowChooseDocuments & (this.NombreDocuments > 1) & this.AllowChooseDocuments) && !this.ChooseDocuments()) goto Fin;
            this.ParentCursorSetHourglass();

            if (!this.OpenExternalApplicationBeforePrint(e, true)) goto Fin;
            if (!this.OpenDocuments(true)) goto Fin;

            this.IsPrinting = true;
            Int32 counter = 0;
            this.NombreElementPrinted = 0;
            this.NombreElementProcessed = 0;

            // The queue holds history records, not entities. Each one is turned into an entity
            // only when its turn comes, so a record that no longer loads stops the batch at that
            // point.
            Queue<IEditHisto> queue = new Queue<IEditHisto>();
            foreach (BaseEditHisto edit in this._relanceItems.UntypedSelectedItems)
                queue.Enqueue(edit);

            #region " - - - Relance printing - - - "

            this.OnPrintStarted(EventArgs.Empty);
            this.ParentStatusSetInfo(FormIcons.Imprime, IxviTra_Editions.BasePublipostage_Print_ImpressionEnCours);
            if (e.IsHandlingPrintProgressCount)
                this.ParentProgressBarInitialize(e.NombreTotal); // NombreTotalAavancement
            else
                this.ParentProgressBarInitialize(queue.Count);
            while (queue.Count > 0)
            {
                IEditHisto edit = queue.Dequeue();
                // Selection is checked again because handlers can deselect queued records while
                // the loop runs.
                if (!edit.Selected) continue;

                Int32 nombreDocumentsTotal = 0;
                string statusText = IxviTra_Editions.BasePublipostage_Print_ImpressionEnCours_WithParam.ToFormatInvariant(edit.EntiteMetier);
                this.ParentStatusSetInfo(FormIcons.Imprime, statusText);
                TEntity entity = this.LoadEntity(edit);
                if (entity == null)
                {
                    UserMessage.MessageCritical(IxviTra_Editions.BasePublipostage_Reedition_EntityNotLoaded_Titel, IxviTra_Editions.BasePublipostage_Reedition_EntityNotLoaded_Message.ToFormatInvariant(edit.Id));
                    goto ErreurOnPrint;
                }

                foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
                {
                    if (group.WriteDataRelance(entity, edit) == false) goto ErreurOnPrint;
                }
                foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
                {
                    Int32 nombreDocuments = group.Print(e.NewPrinter);
                    if (nombreDocuments == -1) goto ErreurOnPrint;
                    // Reminder history is written against the history record being reminded, not
                    // against the loaded entity.
                    if (bHistoriser & ApplicationContext.HistorisationEnabled)
                        if (group.HistoriserEditionRelance(edit, this.AvecSuiviReponse) == false) goto ErreurOnPrint;
                    if (nombreDocuments > 0) nombreDocumentsTotal += 1; // Si un fichier au moins a été généré
                }
                foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
                {
                    if (group.ResetWrittenData(entity) == false) goto ErreurOnPrint;
                }

                if (nombreDocumentsTotal > 0) this.NombreElementPrinted += 1;

                counter += 1;
                e.NombreProcessed += 1;
                if (e.IsHandlingPrintProgressCount)
                    this.ParentProgressBarSetValue(e.NombreProcessed); // Avancement
                else
                    this.ParentProgressBarSetValue(counter);

                this.NombreElementProcessed += 1;

                // The history record, not the entity, is removed from the reminder list. Its
                // ObjectId must still be in that list.
                this._relanceItems.RemoveAt(this._relanceItems.FindObjectIndexByGuid(edit.ObjectId));
                this.OnRecordPrinted(new EntityEventArgs<TEntity>(entity));
                Thread.Sleep(this.DureeAttenteEntreElements);


                // On ferme les documents en cours si on doit imprimer un autre élément.
                if (queue.Count > 0) this.ReopenDocuments(e);
                continue;
                ErreurOnPrint:
                UserMessage.MessageCritical(IxviTra_Editions.BasePublipostage_Print_PrintError_Titel, IxviTra_Editions.BasePublipostage_Print_PrintError_Message);
                break;
            }

            #endregion

            this.CloseDocuments(true);
            this.CloseExternalApplicationAfterPrint();
            /** impression finie **/

            Fin:
            if (ePrinter != null)  // on envoie l'etat de l'impression pour le ressortir dans la fonction mere 
            {
                ePrinter.NombreProcessed = e.NombreProcessed;
            }

            // Fin d'impression
            this.ParentStatusSetInfo(FormIcons.Sablier, IxviTra_Editions.BasePublipostage_Print_CloturePublipostage);
            this.OnPrintFinished(EventArgs.Empty);
            this.IsPrinting = false;
            this.ParentCursorSetDefaut();
            this.ParentResetAllStatusInfo();
        }
        #endregion

        #region " - - - SaveAsPdfFile collection Items - - - "

        /// <summary>
        /// Sauvegarebe les edit en pdf dans le repertoire en paramètre 
        /// </summary>
        public void SaveAsPdfFile(DirectoryInfo folder)
        {
            SaveAsPdfFile(folder, true, true);
        }

        /// <summary>
        /// Sauvegarebe les edit en pdf dans le repertoire en paramètre et on les historise.
        /// <param name="bHistoriser">Historisation des entités ?</param>
        /// </summary>
        public void SaveAsPdfFile(DirectoryInfo folder, Boolean bHistoriser)
        {
            SaveAsPdfFile(folder, bHistoriser, true);
        }

        /// <summary>
        /// Sauvegarebe les edit en pdf dans le repertoire en paramètre et on les historise.
        /// </summary>
        /// <param name="folder">Le répertoire de destination</param>
        /// <param name="bHistoriser">Historisation des entités ?</param>
        /// <param name="bAllowChooseDocuments">permet de choisir les types de documents à imprimer</param>
        public void SaveAsPdfFile(DirectoryInfo folder, Boolean bHistoriser, Boolean bAllowChooseDocuments)
        {
            this.InternalSaveAsPdfFile(folder, bHistoriser, bAllowChooseDocuments);
        }

        /// <summary>
        /// Edition des documents des entités sélectionnées en les enregistrant dans des fichiers pdf
        /// </summary>
        /// <param name="folder">répertoire de destination</param>
        /// <param name="bHistoriser">Historisation des entités ?</param>
        /// <param name="bAllowChooseDocuments">permet de choisir les types de documents à imprimer</param>
        protected void InternalSaveAsPdfFile(DirectoryInfo folder, Boolean bHistoriser, Boolean bAllowChooseDocuments)
        {
            // No printer is chosen here. The args object exists only to carry the progress count
            // and to be passed to the external-application hooks.
            if (this.EstArchive) return;
            if (this.Items.Count == 0) return;
            if (folder == null) throw new ArgumentNullException("folder");

            ChoosePrinterEventArgs e = new ChoosePrinterEventArgs();
            this.ParentStatusSetInfo(FormIcons.Sablier, IxviTra_Editions.BasePublipostage_Print_InitialisationPublipostage);
            this.OnPrintInitializing(EventArgs.Empty);
            try
            {
                this.LoadGroups(ModeEditionDocument.EditInitiale);
            }
            catch (ArgumentException ex)
            {
                UserMessage.MessageException(ex);
                return;
            }
            catch (InvalidOperationException ex)
            {
                UserMessage.MessageException(ex);
                return;
            }

            if ((bAllowChooseDocuments & (this.NombreDocuments > 1) & this.AllowChooseDocuments) && !this.ChooseDocuments()) goto Fin;
            this.ParentCursorSetHourglass();

            if (!this.OpenExternalApplicationBeforePrint(e, true)) goto Fin;
            if (!this.OpenDocuments(true)) goto Fin;

            this.IsPrinting = true;
            Int32 counter = 0;
            this.NombreElementPrinted = 0;
            this.NombreElementProcessed = 0;

            Queue<TEntity> queue = new Queue<TEntity>(this.Items.SelectedItems);

            #region " - - - Standard printing - - - "

            this.OnPrintStarted(EventArgs.Empty);
            this.ParentStatusSetInfo(FormIcons.Imprime, IxviTra_Editions.BasePublipostage_Print_EnregistrementEnCours);
            HashSet<string> usedFileNames = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            if (e.IsHandlingPrintProgressCount)
                this.ParentProgressBarInitialize(e.NombreTotal); // NombreTotalAavancement
            else
                this.ParentProgressBarInitialize(queue.Count);
            while (queue.Count > 0)
            {
                TEntity entity = queue.Dequeue();
                if (!entity.Selected) continue;

                Int32 nombreDocumentsTotal = 0;
                // The file name comes from SaveFileName, which by default is EntiteMetier. Two
                // entities with the same value get a numbered suffix so each has its own path.
                string baseFileName = string.Join("_", (this.SaveFileName(entity) ?? "").Split(Path.GetInvalidFileNameChars()));
                string entityFileName = baseFileName + ".pdf";
                for (int suffix = 2; !usedFileNames.Add(entityFileName); suffix++) entityFileName = baseFileName + " (" + suffix + ").pdf";
                string statusText = IxviTra_Editions.BasePublipostage_InternalSaveAsPdfFile_SauvegardeEnCours.ToFormatInvariant(entityFileName);
                this.ParentStatusSetInfo(FormIcons.Imprime, statusText);
                foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
                {
                    if (group.WriteDataEditInitiale(entity) == false) goto ErreurOnSave;
                }

                // Characters that are invalid in file names were replaced above, so the FileInfo
                // constructor receives a usable name.
                FileInfo file = new FileInfo(Path.Combine(folder.FullName, entityFileName));
                foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
                {
                    // With several groups, each group saves to its own file, named after its title.
                    Int32 nombreDocuments = group.SaveAsPdfFile(this.Groups.Count > 1 ? new FileInfo(Path.ChangeExtension(file.FullName, null) + " - " + group.Titre + ".pdf") : file);
                    if (nombreDocuments == -1) goto ErreurOnSave;
                    if (bHistoriser & ApplicationContext.HistorisationEnabled)
                        if (group.HistoriserEditionInitiale(entity, this.ItemSelectionMode, this.AvecSuiviReponse) == false) goto ErreurOnSave;
                    if (nombreDocuments > 0) nombreDocumentsTotal += 1; // Si un fichier au moins a été généré
                }
                foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
                {
                    if (group.ResetWrittenData(entity) == false) goto ErreurOnSave;
                }

                if (nombreDocumentsTotal > 0) this.NombreElementPrinted += 1;

                counter += 1;
                e.NombreProcessed += 1;
                if (e.IsHandlingPrintProgressCount)
                    this.ParentProgressBarSetValue(e.NombreProcessed); // Avancement
                else
                    this.ParentProgressBarSetValue(counter);

                this.NombreElementProcessed += 1;
                this.Items.RemoveAt(this.Items.FindObjectIndexByGuid(entity.ObjectId));
                this.OnRecordPrinted(new EntityEventArgs<TEntity>(entity));
                Thread.Sleep(this.DureeAttenteEntreElements);

                // On ferme les documents en cours si on doit imprimer un autre élément.
                if (queue.Count > 0) this.ReopenDocuments(e);
                continue;
                // A failed save stops the batch. Entities already saved have been removed from
                // Items, and the rest stay there.
                ErreurOnSave:
                UserMessage.MessageCritical(IxviTra_Editions.BasePublipostage_Print_PrintError_Titel, IxviTra_Editions.BasePublipostage_Print_PrintError_Message);
                break;
            }

            #endregion

            this.CloseDocuments(true);
            this.CloseExternalApplicationAfterPrint();
            /** enregistrement finie **/

            // Fin d'enregistrement
            Fin:
            this.ParentStatusSetInfo(FormIcons.Sablier, IxviTra_Editions.BasePublipostage_Print_CloturePublipostage);
            this.OnPrintFinished(EventArgs.Empty);
            this.IsPrinting = false;
            this.ParentCursorSetDefaut();
            this.ParentResetAllStatusInfo();
        }

        #endregion

        #region " - - - Virtual method after action - - - "

        /// <summary>
        /// Evènement lévé après chaque opération d'édition avant le choix de l'imprimante
        /// </summary>
        protected virtual void PromptUserBeforePrinterChoice(ModeEditionDocument mode)
        {
        }

        /// <summary>
        /// Evènement lévé après chaque opération d'édition avant l'ouverture des documents
        /// </summary>
        protected virtual Boolean OpenExternalApplicationBeforePrint(ChoosePrinterEventArgs e, Boolean bWithStatusText)
        {
            return true;
        }

        /// <summary>
        /// Evènement lévé après l'impression pour fermer l'application externe
        /// </summary>
        protected virtual void CloseExternalApplicationAfterPrint()
        {
            // Rien à écrire...
        }

        /// <summary>
        /// Returns the file name without extension. The caller adds ".pdf". A null item throws.
        /// </summary>
        protected virtual string SaveFileName(TEntity item)
        {
            if (item == null) { throw new ArgumentNullException("item"); }
            return item.EntiteMetier;
        }
        #endregion


        #region " - - - Collection item events - - - "

        /// <summary>
        /// Erreur lors de l'ajout d'un élément : Elément déjà existant.
        /// </summary>
        public event EventHandler<EntityEventArgs<TEntity>> EntityAlreadyInList;
        protected virtual void OnEntityAlreadyInList(EntityEventArgs<TEntity> e)
        {
            if (this.EntityAlreadyInList != null) this.EntityAlreadyInList(this, e);
        }

        /// <summary>
        /// Erreur lors de l'ajout d'un élément : Contenu non valide.
        /// </summary>
        public event EventHandler<EntityEventArgs<TEntity>> EntityNonValide;
        protected virtual void OnEntityNonValide(EntityEventArgs<TEntity> e)
        {
            if (this.EntityNonValide != null) this.EntityNonValide(this, e);
        }

        /// <summary>
        /// Erreur lors de l'ajout d'un élément : Entité non existante.
        /// </summary>
        public event EventHandler EntityNotExists;
        protected virtual void OnEntityNotExists(EventArgs e)
        {
            if (this.EntityNotExists != null) this.EntityNotExists(this, e);
        }
        #endregion


        #region " - - - Entity search methods - - - "

        /// <summary>
        /// Ajout d'un élément ponctuel
        /// </summary>
        protected virtual void InternalAjouterElement(TEntity entity)
        {
            if (entity == null)
            {
                UserMessage.MessageWarning(IxviTra_Editions.BasePublipostage_InternalAjouterElement_EntityNotDefinied_Titel, IxviTra_Editions.BasePublipostage_InternalAjouterElement_EntityNotDefinied_Message);
                this.OnEntityNotExists(EventArgs.Empty);
                return;
            }

            this.ParentCursorSetHourglass();
            this.ParentStatusSetInfo(FormIcons.Loupe, IxviTra_Editions.BasePublipostage_InternalAjouterElement_AjoutEnCours.ToFormatInvariant(entity.EntiteMetier));

            // After a bulk search, single entities cannot be added. The list is reset only by
            // ClearItems or a new search result.
            if (this.ItemSelectionMode == ModeEdition.Masse)
            {
                // Si la recherche de sélection est une recherche de masse, les documents ponctuel ne peuvent pas être ajoutés
                UserMessage.MessageWarning(IxviTra_Editions.BasePublipostage_InternalAjouterElement_AjoutNonAutorise_Titel, IxviTra_Editions.BasePublipostage_InternalAjouterElement_AjoutNonAutorise_Message.ToFormatInvariant(entity.EntiteMetier));
                this.OnEntityNonValide(new EntityEventArgs<TEntity>(entity));
            }
            else
            {
                // Si l'élément sélectionné est déjà dans la liste, on arrête l'ajout.
                foreach (TEntity temp in this.Items)
                {
                    // Null identities are treated as empty strings, so two entities that both have
                    // no identity count as duplicates.
                    if ((temp.IdentiteEntiteMetier ?? "") == (entity.IdentiteEntiteMetier ?? ""))
                    {
                        UserMessage.MessageWarning(IxviTra_Editions.BasePublipostage_InternalAjouterElement_DoublonDansLaListe_Titel, IxviTra_Editions.BasePublipostage_InternalAjouterElement_DoublonDansLaListe_Message.ToFormatInvariant(entity.EntiteMetier));
                        this.OnEntityAlreadyInList(new EntityEventArgs<TEntity>(entity));
                        // A duplicate still goes through Fin, so the cursor and status bar are
                        // restored.
                        goto Fin;
                    }
                }

                this.ParentStatusSetInfo(FormIcons.Loupe, IxviTra_Editions.BasePublipostage_InternalAjouterElement_ValidateEntity.ToFormatInvariant(entity.EntiteMetier));
                if (this.CheckElementValidity(entity) == false)
                {
                    UserMessage.MessageWarning(IxviTra_Editions.BasePublipostage_InternalAjouterElement_ElementNonValide_Titel, IxviTra_Editions.BasePublipostage_InternalAjouterElement_ElementNonValide_Message.ToFormatInvariant(entity.EntiteMetier));
                    this.OnEntityNonValide(new EntityEventArgs<TEntity>(entity));
                }
                else
                {
                    this.ParentStatusSetInfo(FormIcons.Ajout, IxviTra_Editions.BasePublipostage_InternalAjouterElement_AjoutElement.ToFormatInvariant(entity.EntiteMetier));
                    // The mode switches to single-entry only after a successful add. Adding to an
                    // empty list that was in NonDefini therefore sets it to Ponctuelle.
                    this.Items.Add(entity);
                    this.ItemSelectionMode = ModeEdition.Ponctuelle;
                }
            }

            Fin:
            this.ParentCursorSetDefaut();
            this.ParentResetAllStatusInfo();
        }

        protected virtual Boolean CheckElementValidity(TEntity entity)
        {
            return true;
        }

        /// <summary>
        /// Suppression d'un élément ponctuel
        /// </summary>
        protected virtual void InternalSupprimerElement(TEntity entity)
        {
            // A null entity, or one not in Items, is ignored with no message.
            if (entity == null) return;

            this.ParentCursorSetHourglass();
            this.ParentStatusSetInfo(FormIcons.Cancel, IxviTra_Editions.BasePublipostage_InternalSupprimerElement_SuppressionElementEnCours.ToFormatInvariant(entity.EntiteMetier));

            int index = this.Items.FindObjectIndexByGuid(entity.ObjectId);
            if (index != -1)
            {
                this.Items.RemoveAt(index);
            }

            this.ParentCursorSetDefaut();
            this.ParentResetAllStatusInfo();
        }

        #endregion


        #region " - - - Edit by search result - - - "

        /// <summary>
        /// Résultat d'une recherche de masse sans aucun enregistrement
        /// </summary>
        public event EventHandler NoMasseData;
        protected virtual void OnNoMasseData(EventArgs e)
        {
            if (this.NoMasseData != null) this.NoMasseData(this, e);
        }

        /// <summary>
        /// Résultat d'une recherche de masse réussie
        /// </summary>
        public event EventHandler EditMasseLoaded;
        protected virtual void OnEditMasseLoaded(EventArgs e)
        {
            if (this.EditMasseLoaded != null) this.EditMasseLoaded(this, e);
        }

        /// <summary>
        /// Résultat d'une recherche de masse sur la dernière opération d'impression (non reeditee)
        /// </summary>
        protected void InternalRechercheMasseResult(IList<TEntity> result)
        {
            // Clearing happens before the null check, so an empty result also leaves the list
            // empty. While printing, ClearItems is skipped, but Items is still replaced below when
            // results exist.
            this.ClearItems();

            if (result == null || result.Count == 0)
            {
                this.OnNoMasseData(EventArgs.Empty);
                return;
            }

            // Tout va bien
            this.ItemSelectionMode = ModeEdition.Masse;
            // A new collection instance replaces Items. Anyone holding the old reference, such as
            // a bound grid, keeps seeing the previous list and must read Items or UntypedItems
            // again after EditMasseLoaded.
            this.Items = DataEntityCollection<TEntity>.NewInstance(result);

            this.OnEditMasseLoaded(EventArgs.Empty);
        }
        #endregion

        #region " - - - Edit Reponse by search result - - - "

        public event EventHandler ReponseDataLoaded;
        protected virtual void OnReponseDataLoaded(EventArgs e)
        {
            if (this.ReponseDataLoaded != null) this.ReponseDataLoaded(this, e);
        }

        /// <summary>
        /// Element non trouvé
        /// </summary>
        public event EventHandler NoReponseData;
        protected virtual void OnNoReponseData(EventArgs e)
        {
            if (this.NoReponseData != null) this.NoReponseData(this, e);
        }

        /// <summary>
        /// Debut de la validation des réponses
        /// </summary>

        public event EventHandler ValidationReponseStarted;
        protected virtual void OnValidationReponseStarted(EventArgs e)
        {
            if (this.ValidationReponseStarted != null) this.ValidationReponseStarted(this, e);
        }

        /// <summary>
        /// Réponse validée
        /// </summary>
        public event EventHandler<EntityEventArgs<IEditHistoView>> ReponseValidated;
        protected virtual void OnReponseValidated(EntityEventArgs<IEditHistoView> e)
        {
            if (this.ReponseValidated != null) this.ReponseValidated(this, e);
        }

        /// <summary>
        /// Fin de la validation des réponses
        /// </summary>
        public event EventHandler ValidationReponseFinished;
        protected virtual void OnValidationReponseFinished(EventArgs e)
        {
            if (this.ValidationReponseFinished != null) this.ValidationReponseFinished(this, e);
        }

        /// <summary>
        /// Indique que l'utilisateur à demandé le suivi de la réponse
        /// </summary>
        public Boolean AvecSuiviReponse { get; set; }

        /// <summary>
        /// Indique que l'utilisateur est en train de valider des réponses
        /// </summary>
        public Boolean IsValidatingReponse { get; private set; }

        /// <summary>
        /// Indique si l'utilisateur peut choisir ou non de traiter ou non le suivi de la réponse
        /// </summary>
        public Boolean AutoriseChoixSuivi
        {
            get
            {
                // Reading this property can load the initial-print groups as a side effect. It
                // throws InvalidOperationException when no subscriber supplies any group, and it
                // replaces Groups if they were empty.
                if (this.Groups == null || this.Groups.Count == 0) this.LoadGroups(ModeEditionDocument.EditInitiale);
                var availableGroups = from gr in this.Groups.Values where gr.ComportementSuivi == SuiviBehaviour.SelonChoixUtilisateur select gr.GroupId;
                return availableGroups.Any();
            }
        }


        /// <summary>
        /// Validation de la réponse
        /// </summary>
        protected void InternalEnregistreReponse(string codeReponse)
        {
            // The check is on the total count, not the selected count. With nothing selected, the
            // validation events still fire and nothing is saved.
            if (this._attenteReponseItems.Count == 0) return;

            this.ParentCursorSetHourglass();

            this.IsValidatingReponse = true;
            this._nbValidatedReponse = 0;

            Queue<IEditHistoView> queue = new Queue<IEditHistoView>();
            // The selection is copied into a queue because validated records are removed from the
            // list inside the loop.
            foreach (BaseEditHistoView edit in this._attenteReponseItems.UntypedSelectedItems)
                queue.Enqueue(edit);

            this.OnValidationReponseStarted(EventArgs.Empty);
            this.ParentStatusSetInfo(FormIcons.Disquette, IxviTra_Editions.BasePublipostage_InternalEnregistreReponse_ValidationReponseEnCours.ToFormatInvariant(""));
            this.ParentProgressBarInitialize(queue.Count);
            while (queue.Count > 0)
            {
                IEditHistoView edit = queue.Dequeue();
                if (!edit.Selected) continue;

                string statusText = IxviTra_Editions.BasePublipostage_InternalEnregistreReponse_ValidationReponseEnCours.ToFormatInvariant(edit.EntiteMetier);
                this.ParentStatusSetInfo(FormIcons.Disquette, statusText);

                // The reply is set on the record before the database update. If the update fails,
                // the record keeps the new reply in memory while the stored row does not.
                edit.EnregistreReponse(codeReponse);
                if (this.UpdateEditToDatabase(edit) == false)
                {
                    UserMessage.MessageCritical(IxviTra_Editions.BasePublipostage_InternalEnregistreReponse_ReponseNonEnregistree_Titel, IxviTra_Editions.BasePublipostage_InternalEnregistreReponse_ReponseNonEnregistree_Message.ToFormatInvariant(edit.Id));
                    // A failed save keeps the record in the list and moves on to the next one. The
                    // progress bar counts only successes, so it may not reach its maximum.
                    continue;
                }

                this._nbValidatedReponse++;
                this.ParentProgressBarSetValue(this._nbValidatedReponse);

                this._attenteReponseItems.RemoveAt(this._attenteReponseItems.FindObjectIndexByGuid(edit.ObjectId));
                this.OnReponseValidated(new EntityEventArgs<IEditHistoView>(edit));
            }

            this.ParentStatusSetInfo(FormIcons.Sablier, IxviTra_Editions.BasePublipostage_InternalEnregistreReponse_ClotureValidationReponse);
            this.OnValidationReponseFinished(EventArgs.Empty);
            this.IsValidatingReponse = false;
            this.ParentCursorSetDefaut();
            this.ParentResetAllStatusInfo();
        }

        /// <summary>
        /// Résultat d'une recherche de non réponse
        /// </summary>
        protected void InternalRechercheNonReponseResult(IDataEntityCollection result)
        {
            this.ClearAttenteReponseItems();

            if (result == null || result.Count == 0)
            {
                this.OnNoReponseData(EventArgs.Empty);
                return;
            }

            // Tout va bien
            this._attenteReponseItems = result;

            this.OnReponseDataLoaded(EventArgs.Empty);
        }
        #endregion


        #region " - - - Edit Relance by search result - - - "

        public event EventHandler RelanceDataLoaded;
        protected virtual void OnRelanceDataLoaded(EventArgs e)
        {
            if (this.RelanceDataLoaded != null) this.RelanceDataLoaded(this, e);
        }

        /// <summary>
        /// Aucune Relance trouvée
        /// </summary>
        public event EventHandler NoRelanceData;
        protected virtual void OnNoRelanceData(EventArgs e)
        {
            if (this.NoRelanceData != null) this.NoRelanceData(this, e);
        }

        /// <summary>
        /// Erreur lors de l'ajout d'un élément : Elément déjà existant.
        /// </summary>
        public event EventHandler<EntityEventArgs<IEditHisto>> RelanceAlreadyInList;
        protected virtual void OnRelanceAlreadyInList(EntityEventArgs<IEditHisto> e)
        {
            if (this.RelanceAlreadyInList != null) this.RelanceAlreadyInList(this, e);
        }

        /// <summary>
        /// Erreur lors de l'ajout d'un élément : Contenu non valide.
        /// </summary>
        public event EventHandler<EntityEventArgs<IEditHisto>> RelanceNonValide;
        protected virtual void OnRelanceNonValide(EntityEventArgs<IEditHisto> e)
        {
            if (this.RelanceNonValide != null) this.RelanceNonValide(this, e);
        }

        /// <summary>
        /// Erreur lors de l'ajout d'un élément : Entité non existante.
        /// </summary>
        public event EventHandler RelanceNotExists;
        protected virtual void OnRelanceNotExists(EventArgs e)
        {
            if (this.RelanceNotExists != null) this.RelanceNotExists(this, e);
        }

        /// <summary>
        /// Résultat d'une recherche de relance
        /// </summary>
        protected void InternalRechercheRelanceResult(IDataEntityCollection result)
        {
            this.ClearRelanceItems();

            if (result == null || result.Count == 0)
            {
                this.OnNoRelanceData(EventArgs.Empty);
                return;
            }

            // Tout va bien
            this._relanceItemSelectionMode = ModeEdition.Masse;
            // As with the reply list, the result is used directly, and the reminder list is locked
            // into bulk mode until it is cleared.
            this._relanceItems = result;

            this.OnRelanceDataLoaded(EventArgs.Empty);
        }

        /// <summary>
        /// Ajout d'un élément ponctuel à la relance
        /// </summary>
        protected virtual void InternalAjouterElementRelance(IEditHisto edit)
        {
            if (edit == null)
            {
                this.OnRelanceNotExists(EventArgs.Empty);
                return;
            }

            this.ParentCursorSetHourglass();
            this.ParentStatusSetInfo(FormIcons.Loupe, IxviTra_Editions.BasePublipostage_InternalAjouterElementRelance_AjoutElementRelance.ToFormatInvariant(edit.Id));

            // After a bulk reminder search, single records cannot be added.
            if (this._relanceItemSelectionMode == ModeEdition.Masse)
            {
                // Si la recherche de sélection est une recherche de masse, les documents ponctuel ne peuvent pas être ajoutés
                UserMessage.MessageWarning(IxviTra_Editions.BasePublipostage_InternalAjouterElementRelance_AjoutNonAutorise_Titel, IxviTra_Editions.BasePublipostage_InternalAjouterElementRelance_AjoutNonAutorise_Message.ToFormatInvariant(edit.Id));
                this.OnRelanceNonValide(new EntityEventArgs<IEditHisto>(edit));
            }
            else
            {
                // Si l'élément sélectionné est déjà dans la liste, on arrête l'ajout.
                foreach (BaseEditHisto temp in this._relanceItems)
                {
                    // Duplicates are detected by Id, unlike Items, which compares business
                    // identity.
                    if (temp.Id == edit.Id)
                    {
                        UserMessage.MessageWarning(IxviTra_Editions.BasePublipostage_InternalAjouterElementRelance_DoublonDansLaListe_Titel, IxviTra_Editions.BasePublipostage_InternalAjouterElementRelance_DoublonDansLaListe_Message.ToFormatInvariant(edit.Id));
                        this.OnRelanceAlreadyInList(new EntityEventArgs<IEditHisto>(edit));
                        goto Fin;
                    }
                }

                this.ParentStatusSetInfo(FormIcons.Loupe, IxviTra_Editions.BasePublipostage_InternalAjouterElementRelance_ValidationElementEnCours.ToFormatInvariant(edit.Id));
                if (this.CheckElementRelanceValidity(edit) == false)
                {
                    this.OnRelanceNonValide(new EntityEventArgs<IEditHisto>(edit));
                }
                else
                {
                    this.ParentStatusSetInfo(FormIcons.Ajout, IxviTra_Editions.BasePublipostage_InternalAjouterElementRelance_AjoutElement.ToFormatInvariant(edit.Id));
                    this._relanceItems.Add(edit);
                    // The whole list is reselected after an add because PrintRelance prints only
                    // selected records. This also reselects records the user had deselected.
                    this._relanceItems.SelectAll();
                    this._relanceItemSelectionMode = ModeEdition.Ponctuelle;
                }
            }

            Fin:
            this.ParentCursorSetDefaut();
            this.ParentResetAllStatusInfo();
        }

        protected virtual bool CheckElementRelanceValidity(IEditHisto edit)
        {
            return true;
        }

        /// <summary>
        /// Suppression d'un élément ponctuel
        /// </summary>
        protected virtual void InternalSupprimerElementRelance(IEditHisto edit)
        {
            if (edit == null) return;

            this.ParentCursorSetHourglass();
            this.ParentStatusSetInfo(FormIcons.Cancel, IxviTra_Editions.BasePublipostage_InternalSupprimerElementRelance_SuppressionElementEnCours.ToFormatInvariant(edit.Id));

            // A record that is not in the reminder list is ignored.
            int index = this._relanceItems.FindObjectIndexByGuid(edit.ObjectId);
            if (index != -1)
            {
                this._relanceItems.RemoveAt(index);
            }

            this.ParentCursorSetDefaut();
            this.ParentResetAllStatusInfo();
        }
        #endregion


        #region " - - - Select methods - - - "

        /// <summary>
        /// Sélectionne tous les éléments des collections
        /// </summary>
        public void SelectAll()
        {
            if (this.Items != null) this.Items.SelectAll();
            if (this._attenteReponseItems != null) this._attenteReponseItems.SelectAll();
            if (this._relanceItems != null) this._relanceItems.SelectAll();
        }

        /// <summary>
        /// Désélectionne tous les éléments des collections
        /// </summary>
        public void SelectNone()
        {
            if (this.Items != null) this.Items.SelectNone();
            if (this._attenteReponseItems != null) this._attenteReponseItems.SelectNone();
            if (this._relanceItems != null) this._relanceItems.SelectNone();
        }
        #endregion


        #region " - - - Group document methods - - - "

        /// <summary>
        /// Charge le paramètrage des groups de cettes publipostage
        /// </summary>
        /// <param name="mode">Mode d'impression, edition, reedition ou relance</param>
        protected void LoadGroups(ModeEditionDocument mode)
        {
            // Groups is reset before validation. After a failed load, the previous groups are gone
            // and NombreDocuments keeps its old value.
            this.Groups = new GroupeDocumentDictionary<TEntity>();
            // NonDefini is rejected because subscribers could not pick a document set for it.
            if (mode == ModeEditionDocument.NonDefini) throw new ArgumentException(IxviTra_Editions.BasePublipostage_LoadGroups_ModeEditionNonDefini.ToFormatInvariant(mode.ToString()));

            LoadingGroupeDocumentsEventArgs<TEntity> args = new LoadingGroupeDocumentsEventArgs<TEntity>(mode);
            // Groups come only from LoadingGroupeDocuments subscribers. Without a subscriber,
            // every print method stops with a message.
            this.OnLoadingGroupeDocuments(args);

            if (args.Groupes == null || args.Groupes.Count == 0)
            {
                throw new InvalidOperationException(IxviTra_Editions.BasePublipostage_LoadGroups_NoModel.ToFormatInvariant(mode.ToString()));
            }
            else
            {
                this.Groups = args.Groupes;
                // NombreDocuments is the total across all groups, and it gates whether the
                // document chooser is offered.
                this.NombreDocuments = 0;
                foreach (BaseGroupeDocument<TEntity> group in args.Groupes.Values)
                {
                    this.NombreDocuments += group.NombreDocuments;
                }
            }
        }
        #endregion


        #region " - - - Documents edition methods - - - "

        /// <summary>
        /// Permet de modifier la liste des documents a éditer
        /// </summary>
        protected Boolean ChooseDocuments()
        {
            this.ParentStatusSetInfo(FormIcons.Imprime, IxviTra_Editions.BasePublipostage_ChooseDocuments_StatusMessage);

            UserCheckElementCollection elements = new UserCheckElementCollection();
            foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
            {
                // All groups' choices are shown in one list, so element Ids must be told apart
                // across groups.
                foreach (UserCheckElement element in group.UserCheckElements)
                {
                    elements.Add(element);
                }
            }

            ChooseOptionsEventArgs e = new ChooseOptionsEventArgs(IxviTra_Editions.BasePublipostage_ChooseDocuments_Titel, IxviTra_Editions.BasePublipostage_ChooseDocuments_Message, elements);
            this.ParentChooseOptionsUI(e);

            if (!e.Handled) throw new NotImplementedException(IxviTra_Editions.BasePublipostage_ChooseDocuments_NotImplementedException);
            if (e.Cancel) return false;

            List<Guid> todelete = new List<Guid>();
            foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
            {
                foreach (UserCheckElement element in e.Elements)
                {
                    // Every unchecked Id is tried against every group. TryRemoveDocument is
                    // expected to ignore Ids the group does not own.
                    if (!element.Checked) group.TryRemoveDocument(element.Id);
                }
                // Emptied groups are collected and removed after the loop because the dictionary
                // cannot change while it is being enumerated.
                if (group.NombreDocuments == 0) todelete.Add(group.GroupId);
            }
            if (todelete.Count > 0)
            {
                foreach (Guid id in todelete) this.Groups.Remove(id);
            }

            this.NombreDocuments = 0;
            // Unchecking every document returns false, which the print methods treat like a
            // cancel. NombreDocuments is then 0.
            if (this.Groups.Count == 0) return false;
            foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
            {
                this.NombreDocuments += group.NombreDocuments;
            }

            return true;
        }

        /// <summary>
        /// Ouverture de tous les documents d'un groupe
        /// </summary>
        protected Boolean OpenDocuments(Boolean bWithStatusText)
        {
            if (this.Groups == null) return false;
            if (this.Groups.Count == 0) return false;

            if (bWithStatusText) this.ParentStatusSetInfo(FormIcons.Ouvrir, IxviTra_Editions.BasePublipostage_OpenDocuments_StatusMessage);
            foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
            {
                // The groups open in order. The first failure closes them all, including those
                // that never opened, so CloseDocuments must tolerate unopened groups.
                if (group.OpenDocuments() == false) goto ErreurOnOpening;
            }

            return true;

            ErreurOnOpening:
            this.CloseDocuments(false);
            return false;
        }

        /// <summary>
        /// Fermeture de tous les documents d'un groupe
        /// </summary>
        protected void CloseDocuments(Boolean bWithStatusText)
        {
            if (this.Groups == null) return;
            if (this.Groups.Count == 0) return;

            if (bWithStatusText) this.ParentStatusSetInfo(FormIcons.Sablier, IxviTra_Editions.BasePublipostage_CloseDocuments_StatusMessage);
            foreach (BaseGroupeDocument<TEntity> group in this.Groups.Values)
            {
                // Close results are not checked. Every group is asked to close even if an earlier
                // one had trouble.
                group.CloseDocuments();
            }
        }

        /// <summary>
        /// Permet de réouvrir les documents avec einte entité différente, voir que l'application soit toujours ouverte (au cas ou...)
        /// </summary>
        protected Boolean ReopenDocuments(ChoosePrinterEventArgs e)
        {
            // Nothing is reopened unless the subclass asks for a fresh document or application per
            // element. By default, the same open documents are reused for the whole batch.
            if (this.OpenDocumentOnEachElement | this.OpenExternalApplicationOnEachElement)
            {
                CloseDocuments(false);
                // The external application is restarted before the documents are reopened, because
                // the documents depend on it.
                if (this.OpenExternalApplicationOnEachElement)
                {
                    this.CloseExternalApplicationAfterPrint();
                    if (this.OpenExternalApplicationBeforePrint(e, false) == false) return false;
                }
                if (this.OpenDocuments(false) == false) return false;
                return true;
            }

            return true;
        }
        #endregion


        #region " - - - Misc - - - "

        /// <summary>
        /// Vide la collection des entités
        /// </summary>
        public void ClearItems()
        {
            // The lists are not cleared during printing because the print loop removes entries
            // from them.
            if (this.IsPrinting) return;
            this.Items = DataEntityCollection<TEntity>.NewInstance();
            this.ItemSelectionMode = ModeEdition.NonDefini;
        }

        /// <summary>
        /// Vide la collection des entités
        /// </summary>
        public void ClearAttenteReponseItems()
        {
            // The reply list is guarded by the validation flag, not the print flag, because the
            // reply loop removes from it.
            if (this.IsValidatingReponse) return;
            this._attenteReponseItems = DataEntityCollection<BaseEditHistoView>.NewInstance();
        }


        /// <summary>
        /// Vide la collection des entités
        /// </summary>
        public void ClearRelanceItems()
        {
            if (this.IsPrinting) return;
            this._relanceItems = DataEntityCollection<BaseEditHisto>.NewInstance();
            this._relanceItemSelectionMode = ModeEdition.NonDefini;
        }

        protected Boolean CheckInterface(Type tInterface)
        {
            if (tInterface == null) throw new ArgumentNullException("tInterface");
            return this.CheckInterface(tInterface, false);
        }

        protected Boolean CheckInterface(Type tInterface, Boolean skipAmbiguousMatchExeption)
        {
            if (tInterface == null) throw new ArgumentNullException("tInterface");
            try
            {
                // The interface is looked up by simple name only. Two interfaces with that name in
                // different namespaces raise AmbiguousMatchException, and a same-named unrelated
                // interface also matches.
                return this.GetType().GetInterface(tInterface.Name) != null;
            }
            catch (ArgumentNullException ex)
            {
                UserMessage.MessageException(ex);
                return false;
            }
            catch (System.Reflection.AmbiguousMatchException ex)
            {
                // When asked, an ambiguous match counts as implemented, since at least one
                // interface with that name exists.
                if (skipAmbiguousMatchExeption) return true;
                UserMessage.MessageException(ex);
                return false;
            }
        }
        #endregion
        #endregion
    }
}
