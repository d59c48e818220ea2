using System;
using System.Drawing;
using System.Drawing.Printing;


namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Informations lors de l'impression d'une page d'un document
    /// </summary>
    public sealed class EtatPrintPageEventArgs : EventArgs
    {
        /// <summary>
        /// Constructeur par défaut
        /// </summary>
        public EtatPrintPageEventArgs()
        {
            // Only PageSettings gets a fresh default here. The bounds stay as empty rectangles and
            // PrintType keeps its enum default.
            this.PageSettings = new PageSettings();
        }

        /// <summary>
        /// Surcharge permettant de passer les valeurs en paramètres
        /// </summary>
        /// <param name="marginBounds">zone du document réservée aux marges</param>
        /// <param name="pageBounds">zone de la page réservée à l'impression</param>
        /// <param name="pageSettings">rappel des paramètres d'impression</param>
        /// <param name="printType">type d'impression (preview/printer)</param>
        public EtatPrintPageEventArgs(Rectangle marginBounds, Rectangle pageBounds, PageSettings pageSettings, EtatPrintType printType)
        {
            // PageSettings is stored as given and is not null-checked, unlike the
            // PrintPageEventArgs overload, which checks its argument.
            MarginBounds = marginBounds;
            PageBounds = pageBounds;
            PageSettings = pageSettings;
            PrintType = printType;
        }

        /// <summary>
        /// Surcharge à partir d'une valeur de type PrintPageEventArgs
        /// </summary>
        /// <param name="e">echange de valeurs</param>
        /// <param name="printType">type d'impression (preview/printer)</param>
        public EtatPrintPageEventArgs(PrintPageEventArgs e, EtatPrintType printType)
        {
            if (e == null) { throw new ArgumentNullException("e"); }

            MarginBounds = e.MarginBounds;
            PageBounds = e.PageBounds;
            PageSettings = e.PageSettings;
            PrintType = printType;
            // Cancel and HasMorePages are copied in from the source so handlers start from the
            // printer's current values; they are not written back to the source here.
            Cancel = e.Cancel;
            HasMorePages = e.HasMorePages;
        }

        /// <summary>
        /// Valeur correspondant à PrintPageEventArgs.Cancel.
        /// L'impression de la page et des pages restantes
        /// du document est refusée.
        /// </summary>
        public bool Cancel { get; set; }

        /// <summary>
        /// Valeur correspondant à PrintPageEventArgs.HasMorePages.
        /// Indique qu'il reste encore des pages à imprimer.
        /// </summary>
        public bool HasMorePages { get; set; }

        /// <summary>
        /// Valeur correspondant à PrintPageEventArgs.MarginBounds
        /// </summary>
        public Rectangle MarginBounds { get; private set; }

        /// <summary>
        /// Valeur correspondant à PrintPageEventArgs.PageBounds
        /// </summary>
        public Rectangle PageBounds { get; private set; }

        /// <summary>
        /// Valeur correspondant à PrintPageEventArgs.PageSettings
        /// </summary>
        public PageSettings PageSettings { get; private set; }

        /// <summary>
        /// Mode d'impression du document
        /// </summary>
        public EtatPrintType PrintType { get; private set; }
    }
}
