using System;
using System.Collections.Generic;
using System.IO;
using GallaTor.Config;
using GallaTor.Extensions;
using GallaTor.Objets.Core;
using GallaTor.UI.Core;

using CB_Objets_Editions = GallaTor.Objets.Editions.Resources.Editions;

namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Classe de base pour les publipostages Office Interop et Office Open XML
    /// </summary>
    public abstract class BaseOfficePublipostage<TEntity>
        :
        BasePublipostage<TEntity>
        where TEntity : DataEntity
    {
        #region Constructors
        /// <summary>
        /// Crée un nouveau publipostage <see cref="BaseOfficePublipostage{TEntity}"/>
        /// </summary>
        protected BaseOfficePublipostage() : base()
        {
        }
        #endregion

        #region Methods
        /// <summary>
        /// Sauvegarde les documents dans des fichiers WORD
        /// </summary>
        /// <param name="folder">Dossier de sauvegarde</param>
        public void SaveAsWordFile(DirectoryInfo folder)
        {
            // History is recorded and document choice is allowed by default.
            SaveAsWordFile(folder, true, true);
        }

        /// <summary>
        /// Sauvegarde les documents dans des fichiers WORD
        /// </summary>
        /// <param name="folder">Dossier de sauvegarde</param>
        /// <param name="bHistoriser">Le fichier doit-il être historisé ?</param>
        public void SaveAsWordFile(DirectoryInfo folder, bool bHistoriser)
        {
            SaveAsWordFile(folder, bHistoriser, true);
        }

        /// <summary>
        /// Sauvegarde les documents dans des fichiers WORD
        /// </summary>
        /// <param name="folder">Dossier de sauvegarde</param>
        /// <param name="bHistoriser">Le fichier doit-il être historisé ?</param>
        /// <param name="bAllowChooseDocuments">Autorise une proposition du choix des envois</param>
        public void SaveAsWordFile(DirectoryInfo folder, bool bHistoriser, bool bAllowChooseDocuments)
        {
            InternalSaveAsWordFile(folder, bHistoriser, bAllowChooseDocuments);
        }

        /// <summary>
        /// Sauvegarde les documents dans des fichiers WORD
        /// </summary>
        /// <param name="folder">Dossier de sauvegarde</param>
        /// <param name="bHistoriser">Le fichier doit-il être historisé ?</param>
        /// <param name="bAllowChooseDocuments">Autorise une proposition du choix des envois</param>
        protected void InternalSaveAsWordFile(DirectoryInfo folder, bool bHistoriser, bool bAllowChooseDocuments)
        {
            // Archived mail merges and empty item lists return silently. This happens before the
            // folder check, so a null folder is not rejected in those cases.
            if (EstArchive)
            {
                return;
            }
            if (Items.Count == 0)
            {
                return;
            }

            if (folder == null)
            {
                throw new ArgumentNullException("folder");
            }

            ChoosePrinterEventArgs choosePrinterEventArgs = new ChoosePrinterEventArgs();

            // On initialise l'opération
            ParentStatusSetInfo(FormIcons.Sablier, CB_Objets_Editions.BaseOfficePublipostage_InternalSaveAsWordFile_InitialisationPublipostage);
            // Load failures of type ArgumentException or InvalidOperationException are shown and
            // abort the run. They return early, so the closing status and event calls at the end
            // are skipped.
            OnPrintInitializing(EventArgs.Empty);

            try
            {
                LoadGroups(ModeEditionDocument.EditInitiale);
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

            // On propose parfois la sélection des documents qui seront imprimés/enregistrés/envoyés
            if (!bAllowChooseDocuments
                ||
                    !((NombreDocuments > 1) && AllowChooseDocuments)
                ||
                        ChooseDocuments())
            {
                // The run proceeds unless the user cancels the choice. The choice is offered only
                // when it is allowed, there is more than one document, and the subclass permits
                // it.
                ParentCursorSetHourglass();

                // On ouvre les programmes spécifiques si nécessaire
                if (OpenExternalApplicationBeforePrint(choosePrinterEventArgs, true))
                {
                    // On ouvre maintenant les documents
                    if (OpenDocuments(true))
                    {
                        SetIsPrinting(true);

                        int nbPrinted = 0;
                        SetNombreElementPrinted(0);
                        SetNombreElementProcessed(0);

                        // Takes a snapshot of the selected items, because the loop below removes
                        // each processed item from Items.
                        Queue<TEntity> items = new Queue<TEntity>(Items.SelectedItems);

                        OnPrintStarted(EventArgs.Empty);
                        ParentStatusSetInfo(FormIcons.Imprime, CB_Objets_Editions.BaseOfficePublipostage_InternalSaveAsWordFile_EnregistrementEnCours);
                        if (choosePrinterEventArgs.IsHandlingPrintProgressCount)
                        {
                            ParentProgressBarInitialize(choosePrinterEventArgs.NombreTotal);
                        }
                        else
                        {
                            // The progress bar counts either the total provided by the print
                            // arguments or the queued items, and each iteration below reports
                            // against the same source.
                            ParentProgressBarInitialize(items.Count);
                        }

                        bool dataError = false;
                        while (!dataError && items.Count > 0)
                        {
                            TEntity dataEntity = items.Dequeue();
                            // Items deselected after the snapshot was taken are skipped and left
                            // in Items.
                            if (!dataEntity.Selected)
                            {
                                continue;
                            }

                            int nbSaved = 0;
                            // The file name is built as name.extension, for example "Client42"
                            // with "doc" giving "Client42.doc", and it is placed directly inside
                            // the folder.
                            string fName = "{0}.{1}".ToFormatInvariant(SaveFileName(dataEntity), SaveFileWordExtension(dataEntity));

                            string message = CB_Objets_Editions.BaseOfficePublipostage_InternalSaveAsWordFile_SauvegardeEnCours.ToFormatInvariant(fName);
                            ParentStatusSetInfo(FormIcons.Imprime, message);
                            // Data is written into every group before anything is saved. The first
                            // failure stops the whole run.
                            foreach (BaseOfficeGroupeDocument<TEntity> itemGroup in Groups.Values)
                            {
                                if (!itemGroup.WriteDataEditInitiale(dataEntity))
                                {
                                    dataError = true;
                                    break;
                                }
                            }

                            if (dataError)
                            {
                                break;
                            }

                            FileInfo fileInfo = new FileInfo(Path.Combine(folder.FullName, fName));
                            foreach (BaseOfficeGroupeDocument<TEntity> itemGroup in Groups.Values)
                            {
                                // A return of -1 means failure. 0 means nothing was written, which
                                // is not an error but does not count as saved.
                                int nbWrittenDoc = itemGroup.SaveAsWordFile(fileInfo);
                                if (nbWrittenDoc == -1)
                                {
                                    dataError = true;
                                    break;
                                }

                                // This uses a non-short-circuit &, so the context flag is read
                                // even when history is off. History is recorded per group after
                                // that group's save.
                                if (bHistoriser
                                    &
                                        ApplicationContext.HistorisationEnabled)
                                {
                                    // Fixation de l'historique comme étant imprimé ou réimprimé
                                    // On ne peut pas historiser si on ne peut pas obtenir le document grâce
                                    // au fait que Word et Excel sont ouverts
                                    if (!itemGroup.HistoriserEditionInitiale(dataEntity, ItemSelectionMode, AvecSuiviReponse))
                                    {
                                        dataError = true;
                                        break;
                                    }
                                }

                                if (nbWrittenDoc > 0)
                                {
                                    ++nbSaved;
                                }
                            }

                            if (dataError)
                            {
                                break;
                            }

                            foreach (BaseOfficeGroupeDocument<TEntity> itemGroup in Groups.Values)
                            {
                                // Written fields are cleared before the next record, so data from
                                // one record cannot leak into the next.
                                if (!itemGroup.ResetWrittenData(dataEntity))
                                {
                                    dataError = true;
                                    break;
                                }
                            }

                            if (dataError)
                            {
                                break;
                            }

                            if (nbSaved > 0)
                            {
                                // Gestion du nombre d'éléments imprimés (au cas où nombre documents supérieur aux éléments)
                                SetNombreElementPrinted(NombreElementPrinted + 1);
                            }
                            ++nbPrinted;

                            // Mise à jour du total pour la progress bar du formulaire parent
                            ++choosePrinterEventArgs.NombreProcessed;
                            if (choosePrinterEventArgs.IsHandlingPrintProgressCount)
                            {
                                ParentProgressBarSetValue(choosePrinterEventArgs.NombreProcessed);
                            }
                            else
                            {
                                ParentProgressBarSetValue(nbPrinted);
                            }

                            // Gestion du nombre d'éléments imprimés (au cas où nombre documents supérieur aux éléments)
                            SetNombreElementProcessed(NombreElementProcessed + 1);
                            // The entity is removed by its id from the live list once done. After
                            // a data error the entity stays in the list.
                            Items.RemoveAt(Items.FindObjectIndexByGuid(dataEntity.ObjectId));
                            OnRecordPrinted(new EntityEventArgs<TEntity>(dataEntity));
                            // Pause between items. Its length comes from
                            // DureeAttenteEntreElements.
                            System.Threading.Thread.Sleep(DureeAttenteEntreElements);

                            if (items.Count > 0)
                            {
                                // on rouvre les documents, car cela peut poser un problème lors de l'impression
                                // du nouveau document
                                ReopenDocuments(choosePrinterEventArgs);
                            }
                        }

                        if (dataError)
                        {
                            UserMessage.MessageCritical(CB_Objets_Editions.BaseOfficePublipostage_InternalSaveAsWordFile_PrintError_Titel,
                                                    CB_Objets_Editions.BaseOfficePublipostage_InternalSaveAsWordFile_PrintError_Message);
                        }

                        // A la fin de la boucle, on ferme les documents
                        CloseDocuments(true);
                        // Word is closed here only when both the application and the documents
                        // opened. A failed open leaves cleanup to whatever the open code did.
                        CloseExternalApplicationAfterPrint();
                    }
                }
            }

            ParentStatusSetInfo(FormIcons.Sablier, CB_Objets_Editions.BaseOfficePublipostage_InternalSaveAsWordFile_CloturePublipostage);
            OnPrintFinished(EventArgs.Empty);
            SetIsPrinting(false);
            ParentCursorSetDefaut();
            ParentResetAllStatusInfo();
        }

        /// <summary>
        /// Renvoie l'extension utilisée pour les fichiers WORD
        /// </summary>
        /// <param name="item">Elément à enregistrer</param>
        protected virtual string SaveFileWordExtension(TEntity item)
        {
            if (item == null)
            {
                throw new ArgumentNullException("item");
            }

            // Derived classes can override this to change the extension. The base rejects a null
            // item even though it does not use it.
            return "doc";
        }
        #endregion
    }
}
