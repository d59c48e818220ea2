using System;


namespace GallaTor.UI.Core
{
    /// <summary>
    /// Évènements pour choisir une imprimante.
    /// </summary>
    public sealed class ChoosePrinterEventArgs : EventArgs, IUserChoosePrinter
    {
        public ChoosePrinterEventArgs()
        {
            // Progress counting stays off until InitialisePrintProgressHandling is called.
            IsHandlingPrintProgressCount = false;
            _nbProcessed = 0;
            NombreTotal = 0;
        }


        #region IUserChoosePrinter Membres

        /// <summary>
        /// Ancien nom d'imprimante
        /// </summary>
        public string OldPrinter { get; private set; }

        /// <summary>
        /// Nouvelle imprimante choisi
        /// </summary>
        public string NewPrinter { get; private set; }

        /// <summary>
        /// Annule l'opération.
        /// </summary>
        public bool CancelPrint { get; private set; }

        #endregion

        /// <summary>
        /// Détermine si la réponse a été envoyée au modèle.
        /// </summary>
        public bool Handled { get; private set; }

        /// <summary>
        /// True only after InitialisePrintProgressHandling; it gates writes to NombreProcessed.
        /// </summary>
        public bool IsHandlingPrintProgressCount { get; private set; }
       
        /// <summary>
        /// Nombre total à lister
        /// </summary>
        public int NombreTotal { get; private set; }

        private int _nbProcessed;

        /// <summary>
        /// Nombre actuellement sur l'imprimante.
        /// </summary>
        public int NombreProcessed { 
            get => _nbProcessed;
            set
            {
                // Writes made before initialisation are silently dropped, so the count stays 0.
                if (IsHandlingPrintProgressCount)
                    _nbProcessed = value;
            }
        }

        /// <summary>
        /// Envoi la réponse de l'utilisateur à la source de validation.
        /// </summary>
        /// <param name="rep"></param>
        public void SetReponse(IUserChoosePrinter rep)
        {
            // A null answer leaves Handled false and the printer fields as they were.
            if (rep is null)
                return;

            OldPrinter = rep.OldPrinter;
            NewPrinter = rep.NewPrinter;
            CancelPrint = rep.CancelPrint;
            Handled = true;
        }

        /// <summary>
        /// Initialiser la barre de progression du nombre total à lister sur l'imprimante.
        /// </summary>
        /// <param name="nbTotal">Nombre total, habituellement, le <c>Count</c> des éléments.</param>
        public void InitialisePrintProgressHandling(int nbTotal)
        {
            IsHandlingPrintProgressCount = true;
            NombreTotal = nbTotal;
            // Restarts the count at 0 for each new print run.
            _nbProcessed = 0;
        }

    }
}
