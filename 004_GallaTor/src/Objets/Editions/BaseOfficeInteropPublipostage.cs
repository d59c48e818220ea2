using System;
using GallaTor.Objets.Core;
using GallaTor.UI.Core;
using GallaTor.Extensions;
using CB_Objets_Editions = GallaTor.Objets.Editions.Resources.Editions;
namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Classe de base pour les documents pour Publipostage Office Interop
    /// </summary>
    public abstract class BaseOfficeInteropPublipostage<TEntity>
        :
        BaseOfficePublipostage<TEntity>, IDisposable
        where TEntity : DataEntity
    {
        #region Fields
        /// <summary>
        /// Application Word utilisée pour l'impression
        /// </summary>
        private Office.Interop.WordApplication _wordApplication;
        private bool _disposedValue;
        #endregion

        #region Constructors
        /// <summary>
        /// Crée un nouvel objet publipostage <see cref="BaseOfficeInteropPublipostage{TEntity}"/>
        /// </summary>
        protected BaseOfficeInteropPublipostage()
        {

        }
        #endregion

        #region Properties
        /// <summary>
        /// Caractérise si l'application Office doit apparaître à l'impression
        /// </summary>
        protected virtual bool OfficeProgramVisible => false;
        #endregion

        #region Methods
        /// <summary>
        /// Mise à jour des éléments de la classe avant l'impression
        /// </summary>
        /// <param name="e">Arguments d'impression</param>
        /// <param name="bWithStatusText">Y a-t-il des messages de status</param>
        /// <returns><see cref="bool"/></returns>
        protected override bool OpenExternalApplicationBeforePrint(ChoosePrinterEventArgs e, bool bWithStatusText)
        {
            // A null argument is rejected before Word is started, so a bad call never leaves an
            // instance running.
            if (e == null)
            {
                throw new ArgumentNullException("e");
            }

            // When there are no groups, or Word fails to start, this returns false and the base
            // class is never asked to open anything.
            if (!OpenOfficeProgs(bWithStatusText))
            {
                return false;
            }

            // This uses a non-short-circuit &, so both sides are always evaluated. That is
            // harmless here because neither side has a side effect. When no Word document is
            // present, Word was not started and the printer is left unchanged.
            if (_wordApplication != null
                &
                    !string.IsNullOrEmpty(e.NewPrinter))
            {
                // Mise à jour imprimante si nécessaire
                _wordApplication.ChangeActivePrinter(e.NewPrinter);
            }

            // The base is called only once Word is running, so its own work sees the chosen active
            // printer.
            return base.OpenExternalApplicationBeforePrint(e, bWithStatusText);
        }

        /// <summary>
        /// Mise à jour des éléments de la classe après à l'impression
        /// </summary>
        protected override void CloseExternalApplicationAfterPrint()
        {
            // Word is quit and released before the base cleanup runs, which mirrors the order used
            // on opening.
            CloseOfficeProgs();
            base.CloseExternalApplicationAfterPrint();
        }

        /// <summary>
        /// Starts Word only when at least one document in any group is of type Word. Returns false
        /// when there is nothing to print, so the caller can abandon the run.
        /// </summary>
        private bool OpenOfficeProgs(bool bWithStatusText)
        {
            if (Groups == null)
            {
                return false;
            }

            if (Groups.Count == 0)
            {
                return false;
            }

            if (bWithStatusText)
            {
                ParentStatusSetInfo(FormIcons.Sablier, CB_Objets_Editions.BaseOfficeInteropPublipostage_OpenOfficeProgs_StartingApp);
            }

            // On s'occupe de tous les documents
            int nbWordDocs = 0;
            // Excel, PowerPoint and any other type are counted here, but no application is started
            // for them.
            int nbExcelDocs = 0;
            foreach (BaseGroupeDocument<TEntity> groupeDocument in Groups.Values)
            {
                foreach (BaseDocument<TEntity> document in groupeDocument.Documents.Values)
                {
                    switch (document.TypeDocument)
                    {
                        case DocumentType.WordDocument:
                            // Il faut ouvrir WORD
                            ++nbWordDocs;
                            break;
                        default:
                            // Il faut ouvrir EXCEL
                            ++nbExcelDocs;
                            break;
                    }
                }
            }

            try
            {
                if (nbWordDocs > 0)
                {
                    // A fresh instance is created on every call. A previous instance left in the
                    // field is overwritten without being quit.
                    _wordApplication = Office.Interop.WordApplication.NewInstance();
                    _wordApplication.OpenApplication(OfficeProgramVisible);
                }
                return true;
            }
            catch (Office.Interop.ComInteropException ex)
            {
                // When Word fails to start, the user sees the error and any half-started instance
                // is quit before false is returned.
                UserMessage.MessageException(ex);
                CloseOfficeProgs();
                return false;
            }
        }

        private void CloseOfficeProgs()
        {
            if (_wordApplication != null)
            {
                // Quit must come before Dispose so the Word process ends, rather than only the COM
                // wrapper being released. The field is then cleared, so a second call does
                // nothing.
                _wordApplication.Quit();
                _wordApplication.Dispose();
                _wordApplication = null;
            }
        }

        /// <summary>
        /// Libération des ressources utilisées par l'objet <see cref="BaseOfficeInteropPublipostage{TEntity}"/>.
        /// </summary>
        /// <param name="disposing">
        /// Indique si un événement <b>Dispose</b> a été invoqué.<br/>
        /// Pour une <see langword="true"/>, les ressources natives et gérées sont libérées ; pour une valeur <see langword="false"/>, seules les ressources natives sont libérées.<br/>
        /// Remarque : cette méthode est appelée par le code de votre méthode <b>Dispose</b> ou par le finalizer.
        /// </param>
        protected virtual void Dispose(bool disposing)
        {
            // The guard makes a repeated Dispose a no-op. Word is released only through an
            // explicit Dispose, never from a finalizer.
            if (!_disposedValue)
            {
                if (disposing)
                {
                    if (_wordApplication != null)
                    {
                        // Quit is called before Dispose, so a Word instance still open at this
                        // point is asked to close before being released.
                        _wordApplication.Quit();
                        _wordApplication.Dispose();
                    }
                }

                _disposedValue = true;
            }
        }

        /// <summary>
        /// Libération des ressources utilisées par l'objet <see cref="BaseOfficeInteropPublipostage{TEntity}"/>.
        /// </summary>
        public void Dispose()
        {
            // Ne modifiez pas ce code. Placez le code de nettoyage dans la méthode 'Dispose(bool disposing)'
            Dispose(disposing: true);
            // Suppresses finalization, so derived types that add a finalizer do not release twice.
            GC.SuppressFinalize(this);
        }
        #endregion
    }
}
