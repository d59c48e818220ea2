/*
 * Renders one report either to a printer through GDI+ or into a PDF file through PDFsharp, with
 * the same drawing calls for both outputs. The public entry points set the output mode, run the
 * subclass's data check and start the PrintDocument. Its BeginPrint, PrintPage and EndPrint
 * handlers reset the counters, create a PDF page and its graphics for each page in PDF mode, and
 * call the abstract hooks that a subclass implements to lay out its pages. The drawing wrappers
 * switch on the output mode and pass every coordinate through a nested helper that adds the page
 * origin and, for PDF, scales to PDF units. Drawing and measuring only work inside a page event,
 * because the graphics objects and the helper are set there.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.Reflection;
using GallaTor.Extensions;
using GallaTor.UI.Core;
using PdfSharp.Drawing;
using PdfSharp.Drawing.Layout;
using PdfSharp.Pdf;
using XBrush = PdfSharp.Drawing.XBrush;
using XFont = PdfSharp.Drawing.XFont;
using XFontExtensions = GallaTor.Extensions.XFontExtensions;
using XSize = PdfSharp.Drawing.XSize;
using XSizeExtensions = GallaTor.Extensions.XSizeExtensions;
using XSolidBrushExtensions = GallaTor.Extensions.XSolidBrushExtensions;
using XStringFormats = PdfSharp.Drawing.XStringFormats;

namespace GallaTor.Objets.Editions {
    using static CB_Objets_Editions;

    /// <summary>
    ///     Base class of a report that can be printed through GDI+ or rendered to a PDF document
    /// </summary>
    public abstract class BaseEtat : UIComplientObject, IDisposable {
        #region Variables

        /// <summary>
        /// Created by DocumentBeginPrint when the mode is PDF, given one page per PrintPage event,
        /// then saved by ImprimerPdf; it is null until the first PDF run and is cleared again at
        /// the start of each one.
        /// </summary>
        private PdfDocument _pdfDocument;
        /// <summary>
        /// Graphics of the current PDF page, replaced each time a PDF PrintPage event adds a page;
        /// all PDF drawing calls write to it, so it is only meaningful while a page is being
        /// rendered.
        /// </summary>
        private XGraphics _pdfGraphics;
        /// <summary>
        /// Graphics of the current page event, stored in both modes: GDI drawing goes to it, and
        /// every text measurement uses it, including the measurements made for PDF text placement.
        /// </summary>
        private Graphics _gdiGraphics;
        /// <summary>
        /// Origin and resolution used to convert report coordinates for the current page; rebuilt
        /// on every PrintPage event, so it is still null if a drawing or conversion call happens
        /// before the first page.
        /// </summary>
        private PlacingHelper _pHelper;
        /// <summary>
        /// Copied from the page event's Cancel flag after every page; InnerImprimer uses it to stop
        /// printing further copies, ImprimerPdf to skip saving, and Apercu to skip its final steps.
        /// </summary>
        private bool _printCancelled;
        /// <summary>
        /// Guard that turns every Dispose call after the first into a no-op.
        /// </summary>
        private bool _disposedValue = false;

        /// <summary>
        ///     When overrided, allows you to perform input data validation before the document printing
        /// </summary>
        /// <returns>
        ///     True if all values are valid
        /// </returns>
        protected abstract bool CheckDataIsValid();

        /// <summary>
        ///     When overrided, allows you to calculate the total pages to be printed.
        /// </summary>
        /// <param name="e">
        ///     Print document data.
        /// </param>
        /// <returns>
        ///     Total of pages to be printed.
        /// </returns>
        protected abstract int InternalCalculNombrePages(EtatPrintPageEventArgs e);

        /// <summary>
        ///     When overrided, allows you to initialize the class attributes and helpers just before the beginning of the
        ///     printing of the document.
        /// </summary>
        /// <param name="e">
        ///     Init print  arguments
        /// </param>
        protected abstract void OnDocumentBeginPrint(PrintEventArgs e);

        /// <summary>
        ///     When overrided, allows you to manage per-page document parameters.
        /// </summary>
        /// <param name="e">
        ///     Per page document settings
        /// </param>
        protected abstract void OnDocumentQueryPageSettings(QueryPageSettingsEventArgs e);

        /// <summary>
        ///     When overrided, allows you to fill the document with the data and properties of user
        /// </summary>
        /// <param name="e">
        ///     Page printing settings
        /// </param>
        protected abstract void OnDocumentPrintPage(EtatPrintPageEventArgs e);

        /// <summary>
        ///     When overrided, allows you close some objects and dispose the members of first level of the class.
        /// </summary>
        /// <param name="e">
        ///     End print  arguments
        /// </param>
        protected abstract void OnDocumentEndPrint(PrintEventArgs e);

        /// <summary>
        ///     Document sent to the printer
        /// </summary>
        protected PrintDocument Document { get; private set; } = new PrintDocument();
        #endregion

        #region Construction

        #region Constructeurs

        /// <summary>
        ///     Constructor by default, initializes the core of the document to print
        /// </summary>
        protected BaseEtat(string sNomDocument, bool bInitialeOrientationPaysage, float hBasPage, Margins oMarges, string sImprimante, int iNombreCopies) {
            // The four handlers are attached once, for the lifetime of the instance, so every
            // print run of this object, GDI or PDF, printer or preview, passes through the same
            // methods.
            this.Document.BeginPrint += this.DocumentBeginPrint;
            this.Document.QueryPageSettings += this.DocumentQueryPageSettings;
            this.Document.PrintPage += this.DocumentPrintPage;
            this.Document.EndPrint += this.DocumentEndPrint;

            // The document name is required because it is written into the PrintDocument and into
            // the user prompts shown by PromptInfoNoElement and PromptParamNotInitialized.
            if (sNomDocument == null) {
                throw new ArgumentNullException(nameof(sNomDocument));
            }
            // The margins object is assigned directly to the default page settings below, and the
            // page events later derive MarginBounds from it.
            if (oMarges == null) {
                throw new ArgumentNullException(nameof(oMarges));
            }

            // Height of the footer band, in the same units as the page's MarginBounds;
            // PrintBasDePage places its two footer strings in a band of this height at the bottom
            // of the margin area.
            this.HauteurPiedPage = hBasPage;
            // A null printer name means the document keeps the printer its settings start with, as
            // resolved a few lines below.
            this.ImprimanteSelectionnee = sImprimante;
            // Used as the loop bound in InnerImprimer: each copy is a separate print run, and a
            // value of zero or less means Document.Print is never called.
            this.NombreCopies = iNombreCopies;
            // The mode stays NonDefini until a public entry point switches it to Unitaire for the
            // duration of one call.
            this.ModeTraitement = ModeTraitementEtat.NonDefini;

            //document properties
            var doc = this.Document;
            // The name set here is what the print queue shows and what the two prompt methods
            // insert into their messages.
            doc.DocumentName = sNomDocument;
            doc.DefaultPageSettings.Landscape = bInitialeOrientationPaysage;
            // Read before the printer name is overwritten, so that SelectionneImprimante(null) can
            // later restore the printer the settings started with.
            this.ImprimanteInitiale = doc.DefaultPageSettings.PrinterSettings.PrinterName;
            // Example: with sImprimante null the settings keep the name read into
            // ImprimanteInitiale; with a name given, that printer is targeted from the first print
            // on.
            doc.DefaultPageSettings.PrinterSettings.PrinterName = this.ImprimanteSelectionnee ?? this.ImprimanteInitiale;
            doc.DefaultPageSettings.Margins = oMarges;
            // With OriginAtMargins the GDI coordinate (0,0) lies at the top-left corner of the
            // margin area, which is why the GDI helper uses a zero origin while the PDF helper
            // adds MarginBounds.Location itself.
            doc.OriginAtMargins = true;

            //Font & brush formats
            TxtAlignTopLeft.Alignment = StringAlignment.Near;
            // Alignment sets the horizontal position and LineAlignment the vertical one; Near
            // means left or top, Center the middle, Far right or bottom for left-to-right text,
            // giving the nine formats named after the corner or edge they snap to.
            TxtAlignTopLeft.LineAlignment = StringAlignment.Near;
            TxtAlignTopCenter.Alignment = StringAlignment.Center;
            TxtAlignTopCenter.LineAlignment = StringAlignment.Near;
            TxtAlignTopRight.Alignment = StringAlignment.Far;
            TxtAlignTopRight.LineAlignment = StringAlignment.Near;
            TxtAlignMiddleLeft.Alignment = StringAlignment.Near;
            TxtAlignMiddleLeft.LineAlignment = StringAlignment.Center;
            TxtAlignMiddleCenter.Alignment = StringAlignment.Center;
            TxtAlignMiddleCenter.LineAlignment = StringAlignment.Center;
            TxtAlignMiddleRight.Alignment = StringAlignment.Far;
            TxtAlignMiddleRight.LineAlignment = StringAlignment.Center;
            TxtAlignBottomLeft.Alignment = StringAlignment.Near;
            TxtAlignBottomLeft.LineAlignment = StringAlignment.Far;
            TxtAlignBottomCenter.Alignment = StringAlignment.Center;
            TxtAlignBottomCenter.LineAlignment = StringAlignment.Far;
            TxtAlignBottomRight.Alignment = StringAlignment.Far;
            TxtAlignBottomRight.LineAlignment = StringAlignment.Far;
        }

        #endregion

        #region Properties

        /// <summary>
        ///     PrintType  (GDI or PDF)
        /// </summary>
        protected EtatPrintType PrintType { get; set; }

        /// <summary>
        /// Unitaire while Imprimer, ImprimerPdf or Apercu is running and NonDefini otherwise; it is
        /// only changed through the constructor and MajModeTraitement.
        /// </summary>
        protected ModeTraitementEtat ModeTraitement { get; private set; }

        /// <summary>
        ///     Gets the current page number
        /// </summary>
        protected int CurrentPageNumber { get; private set; }

        /// <summary>
        ///     Gets the total pages number to be printed
        /// </summary>
        protected int TotalPages { get; private set; }

        /// <summary>
        ///     Date of the print
        /// </summary>
        protected DateTime DatePrint { get; private set; }

        /// <summary>
        ///     Obtient le nom de l'imprimante utilisée avant l'impression
        /// </summary>
        protected string ImprimanteInitiale { get; private set; }

        /// <summary>
        ///     Name of the printer used during the printing
        /// </summary>
        protected string ImprimanteSelectionnee { get; private set; }


        /// <summary>
        /// Number of separate print runs InnerImprimer performs; copies are produced by repeating
        /// Document.Print, not through the printer's own copy count.
        /// </summary>
        protected int NombreCopies { get; private set; }


        /// <summary>
        /// Nine StringFormat instances shared by every drawing call of this report and configured
        /// in the constructor; Dispose releases them, so callers must not dispose them or keep them
        /// beyond this object's lifetime.
        /// </summary>
        protected StringFormat TxtAlignTopLeft { get; private set; } = new StringFormat();
        protected StringFormat TxtAlignTopCenter { get; private set; } = new StringFormat();
        protected StringFormat TxtAlignTopRight { get; private set; } = new StringFormat();
        protected StringFormat TxtAlignMiddleLeft { get; private set; } = new StringFormat();
        protected StringFormat TxtAlignMiddleCenter { get; private set; } = new StringFormat();
        protected StringFormat TxtAlignMiddleRight { get; private set; } = new StringFormat();
        protected StringFormat TxtAlignBottomLeft { get; private set; } = new StringFormat();
        protected StringFormat TxtAlignBottomCenter { get; private set; } = new StringFormat();
        protected StringFormat TxtAlignBottomRight { get; private set; } = new StringFormat();
        #endregion

        #region Member Functions

        /// <summary>
        /// Switches the target printer for later prints; passing null goes back to the printer
        /// captured as ImprimanteInitiale at construction.
        /// </summary>
        internal void SelectionneImprimante(string imprimante) {
            this.ImprimanteSelectionnee = imprimante;
            this.Document.DefaultPageSettings.PrinterSettings.PrinterName = imprimante ?? this.ImprimanteInitiale;
        }

        /// <summary>
        /// Informs the user that there is nothing to print, with the document name formatted into
        /// the message using the invariant culture.
        /// </summary>
        protected void PromptInfoNoElement() {
            UserMessage.MessageInformation(BaseEtat_PromptInfoNoElement_Titel, CB_Objets_Editions.BaseEtat_PromptInfoNoElement_Message.ToFormatInvariant( this.Document.DocumentName));
        }

        /// <summary>
        /// Informs the user that the parameter named in param has not been set, with the parameter
        /// name and the document name formatted into the message.
        /// </summary>
        protected void PromptParamNotInitialized(string param) {
            UserMessage.MessageInformation(BaseEtat_PromptParamNotInitialized_Titel,
                                           CB_Objets_Editions.BaseEtat_PromptParamNotInitialized_Message.ToFormatInvariant(param, this.Document.DocumentName));
        }

        /// <summary>
        ///     Prints the document
        /// </summary>
        public void Imprimer() {
            // The mode is Unitaire only around the single InnerImprimer call and is set back to
            // NonDefini once it returns.
            this.MajModeTraitement(ModeTraitementEtat.Unitaire);
            this.InnerImprimer();
            this.MajModeTraitement(ModeTraitementEtat.NonDefini);
        }

        /// <summary>
        /// Prints NombreCopies copies by calling Document.Print once per copy; the data check runs
        /// again before each copy, so data that becomes invalid between runs stops the loop at that
        /// point.
        /// </summary>
        protected internal void InnerImprimer() {
            // Must be set before Print, because DocumentBeginPrint and DocumentPrintPage throw
            // InvalidOperationException for any mode other than Gdi or Pdf.
            this.PrintType = EtatPrintType.Gdi;

            for (int i = 1, loopTo = this.NombreCopies; i <= loopTo; i++) {
                try {
                    // A failed data check ends the loop: no further copies are printed and no
                    // message is shown by this method.
                    if (!this.CheckDataIsValid()) {
                        break;
                    }
                    // Runs the whole event sequence synchronously: BeginPrint, then
                    // QueryPageSettings and PrintPage for each page, then EndPrint.
                    this.Document.Print();
                    // Set by DocumentPrintPage when a page cancels, for example when the report
                    // has zero pages; later copies would give the same result, so the loop stops.
                    if (this._printCancelled) {
                        break;
                    }
                }
                catch (ArgumentException ex) {
                    // Only ArgumentException is caught; the user sees it and the loop goes on to
                    // the next copy, while any other exception leaves this method.
                    UserMessage.MessageException(ex);
                }
            }
        }

        /// <summary>
        /// Renders the report into a new PdfDocument through the same page events as printing, then
        /// writes it to pdfDocumentPath.
        /// </summary>
        public void ImprimerPdf(string pdfDocumentPath) {
            this.MajModeTraitement(ModeTraitementEtat.Unitaire);
            // Selecting PDF mode makes DocumentBeginPrint create the PdfDocument and each
            // PrintPage add a PDF page with its own graphics.
            this.PrintType = EtatPrintType.Pdf;

            // Cleared so that a document from an earlier run is never saved by mistake;
            // DocumentBeginPrint creates the one for this run.
            this._pdfDocument = null;

            if (!this.CheckDataIsValid()) {
                return;
            }

            // A PreviewPrintController renders the pages in memory instead of sending them to a
            // printer, so the drawing only reaches the PDF graphics; the document's own controller
            // is put back for later prints.
            PrintController controller = this.Document.PrintController;
            this.Document.PrintController = new PreviewPrintController();
            this.Document.Print();
            this.Document.PrintController = controller;

            // A cancelled page, for example a report computing zero pages, stops here and no file
            // is written.
            if (this._printCancelled) {
                return;
            }

            // The saved file has exactly as many pages as PrintPage events occurred, since each
            // event in PDF mode adds one page before the subclass draws.
            this._pdfDocument.Save(pdfDocumentPath);
            this.MajModeTraitement(ModeTraitementEtat.NonDefini);
        }

        /// <summary>
        ///     Print a preview of the document
        /// </summary>
        public void Apercu() {
            // The mode is set for the duration of the preview request and reset after it, before
            // the Handled check.
            this.MajModeTraitement(ModeTraitementEtat.Unitaire);
            // Previews are always drawn in GDI mode, through the same handlers as a printer run.
            this.PrintType = EtatPrintType.Gdi;

            // Invalid data stops before any preview request is raised.
            if (!this.CheckDataIsValid()) {
                return;
            }

            // The args carry the configured PrintDocument, so whoever handles the request prints
            // it through this object's handlers.
            GdiPrintPreviewEventArgs e = new GdiPrintPreviewEventArgs(this.Document);

            // Only a handler of this request can show the preview; this class draws nothing until
            // that handler starts printing the document it was given.
            this.OnParentRequireGdiPrintPreviewUI(e);

            // A cancelled page during the preview skips the mode reset and the Handled check
            // below.
            if (this._printCancelled) {
                return;
            }

            this.MajModeTraitement(ModeTraitementEtat.NonDefini);

            // Nothing marked the request as handled, so no preview could be shown; a
            // NotImplementedException is raised after the mode has been reset.
            if (!e.Handled) {
                throw new NotImplementedException(BaseEtat_Apercu_NotImplementedException);
            }
        }

        /// <summary>
        /// Lets a subclass recompute TotalPages during a print, for example once it knows how many
        /// rows fit on a page, instead of relying on the first-page calculation alone.
        /// </summary>
        protected void CalculerNombrePages(EtatPrintPageEventArgs e) {
            this.TotalPages = this.InternalCalculNombrePages(e);
        }

        /// <summary>
        /// Entry point for changing ModeTraitement from inside the assembly as well as from
        /// subclasses.
        /// </summary>
        protected internal void MajModeTraitement(ModeTraitementEtat mode) {
            this.ModeTraitement = mode;
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Runs once per Document.Print call, before the first page; it resets per-run state so
        /// each copy or preview restarts numbering from zero.
        /// </summary>
        private void DocumentBeginPrint(object sender, PrintEventArgs e) {
            // The counters are cleared before the subclass hook runs, so OnDocumentBeginPrint
            // already sees page 0, a zero total and this run's DatePrint.
            this.CurrentPageNumber = 0;
            this.TotalPages = 0;
            this._printCancelled = false;
            // Taken once per run, so every footer of the run shows the same date and time, even on
            // a long print.
            this.DatePrint = DateTime.Now;
            this.OnDocumentBeginPrint(e);

            // The mode is checked after the subclass hook; an invalid mode therefore still lets
            // OnDocumentBeginPrint run before the exception.
            switch (this.PrintType) {
                case EtatPrintType.Pdf: {
                        // A fresh PdfDocument per run; pages are appended to it by
                        // DocumentPrintPage and ImprimerPdf saves it afterwards.
                        this._pdfDocument = new PdfDocument();
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        // A run started without choosing a mode is rejected here, before any page
                        // is drawn; the message contains the mode and the current method.
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.Gdi: {
                        break;
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Prepares the graphics and coordinate helper for one page, computes the page total on the
        /// first page, calls the subclass to draw, and copies its continue and cancel decisions
        /// back to the print system.
        /// </summary>
        private void DocumentPrintPage(object sender, PrintPageEventArgs e) {
            switch (this.PrintType) {

                case EtatPrintType.Gdi: {
                        // GDI drawing goes straight to the printer or preview graphics.
                        this._gdiGraphics = e.Graphics;
                        // Zero origin because OriginAtMargins already places (0,0) at the margin
                        // corner; DpiX is only stored, since GDI conversion adds the origin and
                        // nothing else.
                        this._pHelper = new PlacingHelper(new Point(0, 0), dpiResolution: e.Graphics.DpiX);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // Still stored in PDF mode because MeasureString and PdfMeasureString
                        // measure text through this graphics.
                        this._gdiGraphics = e.Graphics;
                        // Page event bounds are in hundredths of an inch, hence a resolution of
                        // 100; the origin adds the margins that GDI gets from OriginAtMargins.
                        // Example: one-inch left and top margins give an origin of (100, 100).
                        this._pHelper = new PlacingHelper(e.MarginBounds.Location, dpiResolution: 100f);
                        // One PDF page per PrintPage event, appended in print order.
                        PdfPage pdfPage = this._pdfDocument.Pages.Add();

                        if (e.PageSettings.Landscape) {
                            pdfPage.Orientation = PdfSharp.PageOrientation.Landscape;
                            // The media box takes the paper's portrait size (page bounds are not turned
                            // on every platform); PDFsharp turns it for a landscape page when it saves.
                            pdfPage.MediaBox = new PdfRectangle(new Rectangle(e.PageBounds.X, e.PageBounds.Y, e.PageSettings.PaperSize.Width, e.PageSettings.PaperSize.Height).ToXRect(this._pHelper.DpiResolution));
                        }
                        else {
                            // For a portrait page the page bounds already have the right width and
                            // height and are used directly.
                            pdfPage.Orientation = PdfSharp.PageOrientation.Portrait;
                            // Example: a Letter page with PageBounds 850 by 1100 hundredths of an
                            // inch becomes a media box of 8.5 by 11 inches once scaled with the
                            // resolution of 100.
                            pdfPage.MediaBox = new PdfRectangle(e.PageBounds.ToXRect(this._pHelper.DpiResolution));
                        }

                        // All PDF drawing for this page goes to this graphics until the next
                        // PrintPage event replaces it.
                        this._pdfGraphics = XGraphics.FromPdfPage(pdfPage);

                        break;
                    }

                case EtatPrintType.NonDefini: {
                        // Reached only if the mode changed after BeginPrint accepted it, since
                        // BeginPrint rejects the same values.
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }

            // Wrapper handed to the subclass hooks; its Cancel and HasMorePages flags are copied
            // back to the real event at the end of this method.
            EtatPrintPageEventArgs printPageEventArg = new EtatPrintPageEventArgs(e, this.PrintType);
            bool hasPages = true;

            // Only the first page of a run computes the total, since DocumentBeginPrint reset
            // CurrentPageNumber to zero; the total is computed after the page graphics exist, so
            // the subclass may measure text.
            if (this.CurrentPageNumber == 0) {
                this.TotalPages = this.InternalCalculNombrePages(printPageEventArg);
                // A report with nothing to print cancels on its first page without calling
                // OnDocumentPrintPage, and CurrentPageNumber stays at 0.
                if (this.TotalPages == 0) {
                    printPageEventArg.Cancel = true;
                    hasPages = false;
                }
            }

            if (hasPages) {
                // Incremented before the hook, so the subclass sees 1 on the first page, 2 on the
                // second and so on.
                this.CurrentPageNumber += 1;
                this.OnDocumentPrintPage(printPageEventArg);
            }

            // The subclass decides whether the run continues: HasMorePages false ends the run
            // after this page, and Cancel true stops it.
            e.Cancel = printPageEventArg.Cancel;
            e.HasMorePages = printPageEventArg.HasMorePages;
            // Remembered so that the public entry points can tell a cancelled run from a completed
            // one once Print returns.
            this._printCancelled = e.Cancel;
        }

        /// <summary>
        /// Runs once after the last page, or after a cancel; the subclass hook is called first, for
        /// every mode.
        /// </summary>
        private void DocumentEndPrint(object sender, PrintEventArgs e) {
            this.OnDocumentEndPrint(e);

            switch (this.PrintType) {
                case EtatPrintType.Pdf: {
                        // In PDF mode the end event is marked cancelled once the pages are
                        // complete.
                        e.Cancel = true;
                        break;
                    }
                case EtatPrintType.NonDefini: {
                        // Same rule as the other handlers: only Gdi and Pdf are accepted, so an
                        // unset mode fails here too.
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.Gdi: {
                        break;
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Passes the per-page settings query straight to the subclass, which can change paper or
        /// orientation before each page; the landscape check in DocumentPrintPage then reads the
        /// result.
        /// </summary>
        private void DocumentQueryPageSettings(object sender, QueryPageSettingsEventArgs e) {
            this.OnDocumentQueryPageSettings(e);
        }

        /// <summary>
        /// Empty by default; PrintBasDePage calls it when the page number it prints is larger than
        /// TotalPages, so a subclass can react to a page count that was too small.
        /// </summary>
        protected virtual void OnPageNumberingOverflow(EtatPageNumberingOverflowEventArgs e) {
        }
        #endregion

        #region Helpers

        /// <summary>
        /// Set once by the constructor from hBasPage; PrintBasDePage uses it as both the height and
        /// the bottom offset of the footer band.
        /// </summary>
        protected float HauteurPiedPage { get; private set; }

        /// <summary>
        /// Draws a grid of nbLignes rows by nbColonnes columns whose first row and first column are
        /// shaded light gray, leaving the top-left cell blank and without top or left border, and
        /// returns the Y just below the grid.
        /// </summary>
        protected float PrintTableau(PointF topLeft, int nbLignes, int nbColonnes, float hLigne, float lColonne) {
            // Example: topLeft (10, 10), 3 rows, 4 columns, hLigne 20 and lColonne 50 give a grid
            // 200 wide and 60 high, ending at Y 70.
            var yCoord = topLeft.Y;

            // Header band across all columns but the first; in the example it is the rectangle
            // (60, 10, 150, 20).
            this.FillRectangle(Brushes.LightGray, topLeft.X + lColonne, yCoord, lColonne * (nbColonnes - 1), hLigne);
            // First-column band below the header; in the example (10, 30, 50, 40). Both fills come
            // before the lines so that the borders stay visible on top of them.
            this.FillRectangle(Brushes.LightGray, topLeft.X, yCoord + hLigne, lColonne, hLigne * (nbLignes - 1));

            // nbLignes + 1 horizontal lines, one above each row and one below the last; the loop
            // bound is inclusive on purpose.
            for (int i = 0, loopTo = nbLignes; i <= loopTo; i++) {
                if (i == 0) {
                    // The top line starts one column in, so the empty top-left cell has no upper
                    // border; in the example it runs from (60, 10) to (210, 10).
                    this.DrawLine(Pens.Black, topLeft.X + lColonne, yCoord + (i * hLigne), topLeft.X + (nbColonnes * lColonne), yCoord + (i * hLigne));
                }
                else {
                    // Every other horizontal line spans the full width; in the example at Y 30, 50
                    // and 70 from X 10 to 210.
                    this.DrawLine(Pens.Black, topLeft.X, yCoord + (i * hLigne), topLeft.X + (nbColonnes * lColonne), yCoord + (i * hLigne));
                }
            }

            // nbColonnes + 1 vertical lines, one left of each column and one after the last.
            for (int i = 0, loopTo1 = nbColonnes; i <= loopTo1; i++) {
                if (i == 0) {
                    // The leftmost line starts one row down, leaving the top-left cell without a
                    // left border; in the example from (10, 30) to (10, 70).
                    this.DrawLine(Pens.Black, topLeft.X + (i * lColonne), yCoord + hLigne, topLeft.X + (i * lColonne), yCoord + (nbLignes * hLigne));
                }
                else {
                    // The other vertical lines span the full height; in the example at X 60, 110,
                    // 160 and 210 from Y 10 to 70.
                    this.DrawLine(Pens.Black, topLeft.X + (i * lColonne), yCoord, topLeft.X + (i * lColonne), yCoord + (nbLignes * hLigne));
                }
            }

            // Callers can start drawing the next block at the returned Y; in the example 10 + 20 ×
            // 3 = 70.
            return yCoord + (hLigne * nbLignes);
        }

        /// <summary>
        /// Returns the inner text rectangle of one cell of a grid laid out as in PrintTableau, with
        /// ligne and colonne counted from zero and each side inset by the matching margin.
        /// </summary>
        protected static RectangleF GetCaseTableau(PointF topLeft, int ligne, int colonne, float hLigne, float lColonne, Margins margin) {
            if (margin == null) {
                throw new System.ArgumentNullException(nameof(margin));
            }

            // Example: topLeft (10, 10), ligne 1, colonne 2, hLigne 20, lColonne 50 and all
            // margins 2 give (112, 32, 46, 16).
            return new RectangleF(topLeft.X + (lColonne * colonne) + margin.Left, topLeft.Y + (hLigne * ligne) + margin.Top, lColonne - margin.Left - margin.Right,
                                  hLigne - margin.Top - margin.Bottom);
        }

        /// <summary>
        ///     Adds the bottom page print with the current date, the page number and the total pages number.
        /// </summary>
        protected void PrintBasDePage(EtatPrintPageEventArgs e) {
            // Left footer text is the run's DatePrint as short date and short time joined by a
            // space; both parts follow the current culture, only the joining uses the invariant
            // one.
            this.PrintBasDePage(e, "{0} {1}".ToFormatInvariant(this.DatePrint.ToShortDateString(), this.DatePrint.ToShortTimeString()));
        }

        protected void PrintBasDePage(EtatPrintPageEventArgs e, string leftText) {
            // Uses the current page counter, which DocumentPrintPage has already incremented for
            // this page.
            this.PrintBasDePage(e, leftText, this.CurrentPageNumber);
        }

        /// <summary>
        /// Draws leftText at the bottom left and the page count at the bottom right of a band of
        /// height HauteurPiedPage at the foot of the margin area.
        /// </summary>
        protected void PrintBasDePage(EtatPrintPageEventArgs e, string leftText, int currentPage) {
            if (e == null) {
                throw new ArgumentNullException(nameof(e));
            }

            // Coordinates are relative to the margin area, matching the zero origin in GDI mode
            // and the margin origin added by the PDF helper.
            var widht = e.MarginBounds.Width;
            var height = e.MarginBounds.Height;

            // Example: page 5 with a computed total of 4 fires OnPageNumberingOverflow; the footer
            // is still drawn with "5" and "4".
            if (currentPage > this.TotalPages) {
                this.OnPageNumberingOverflow(new EtatPageNumberingOverflowEventArgs(currentPage, this.TotalPages));
            }

            // The font is created per call and disposed once both strings are drawn, so nothing
            // needs to keep it afterwards.
            using (Font fnt = new Font("Arial", 8, FontStyle.Italic, GraphicsUnit.Point)) {
                // Example: MarginBounds height 1000 and HauteurPiedPage 30 give the band (0, 970,
                // width, 30), with text snapped to its bottom-left corner.
                this.DrawString(leftText, fnt, Brushes.Black, new RectangleF(0, height - this.HauteurPiedPage, widht, this.HauteurPiedPage), this.TxtAlignBottomLeft);
                // The page count goes into the same band, snapped to its bottom-right corner; the
                // number and total are formatted into a resource string with the invariant
                // culture.
                this.DrawString(BaseEtat_PrintBasDePage_Text.ToFormatInvariant(currentPage, this.TotalPages), fnt, Brushes.Black,
                                new RectangleF(0, height - this.HauteurPiedPage, widht, this.HauteurPiedPage), this.TxtAlignBottomRight);
            }
        }
        #endregion
        #endregion


        #region IDisposable Support

        /// <summary>
        /// Standard dispose pattern; managed resources are released only when called from Dispose,
        /// never from a finalizer.
        /// </summary>
        protected virtual void Dispose(bool disposing) {
            if (!this._disposedValue) {
                if (disposing) {

                    // Only the graphics of the last PDF page is still referenced; the GDI graphics
                    // is not disposed here because it belongs to the page event it came from.
                    this._pdfGraphics?.Dispose();
                    
                    // The shared formats die with the report, so no drawing call may use them
                    // afterwards.
                    this.TxtAlignTopLeft?.Dispose();
                    this.TxtAlignTopCenter?.Dispose();
                    this.TxtAlignTopRight?.Dispose();
                    this.TxtAlignMiddleLeft?.Dispose();
                    this.TxtAlignMiddleCenter?.Dispose();
                    this.TxtAlignMiddleRight?.Dispose();
                    this.TxtAlignBottomLeft?.Dispose();
                    this.TxtAlignBottomCenter?.Dispose();
                    this.TxtAlignBottomRight?.Dispose();

                    // Detaches the handlers attached in the constructor, then disposes the
                    // PrintDocument, after which this instance cannot print again.
                    if (this.Document != null) {
                        this.Document.BeginPrint -= this.DocumentBeginPrint;
                        this.Document.PrintPage -= this.DocumentPrintPage;
                        this.Document.EndPrint -= this.DocumentEndPrint;
                        this.Document.Dispose();
                    }

                    // The PDF document of the last run, if any, is released as well; a path passed
                    // to ImprimerPdf has already been written by then.
                    this._pdfDocument?.Dispose();
                }
            }
            // Marks the object disposed so a second call does nothing.
            this._disposedValue = true;
        }

        /// <summary>
        /// Public dispose releases everything and removes the object from finalization, as the
        /// pattern requires.
        /// </summary>
        public void Dispose() {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion

        #region Extensions

        #region Graphics

        /// <summary>
        /// Measures with the current page's GDI graphics, so it is only valid inside a page event
        /// or a hook called from one.
        /// </summary>
        protected SizeF MeasureString(string text, Font font) {
            return this._gdiGraphics.MeasureString(text, font);
        }

        /// <summary>
        /// The layout width is rounded to an integer with Convert.ToInt32, which rounds halves to
        /// even: 120.5 becomes 120 and 121.5 becomes 122.
        /// </summary>
        protected SizeF MeasureString(string text, Font font, float layoutWidth, StringFormat format) {
            return this._gdiGraphics.MeasureString(text, font, Convert.ToInt32(layoutWidth), format);
        }

        /// <summary>
        /// PDF text is measured with the same GDI graphics, so both outputs wrap and place text
        /// from the same numbers.
        /// </summary>
        protected SizeF PdfMeasureString(string text, Font font) {
            return this.MeasureString(text, font);
        }

        /// <summary>
        /// Used by DrawStringForPdf to find the height of wrapped text before placing it
        /// vertically.
        /// </summary>
        protected SizeF PdfMeasureString(string text, Font font, float layoutWidth, StringFormat format) {
            return this.MeasureString(text, font, layoutWidth, format);
        }

        #region DrawArc

        /// <summary>
        /// Draws an arc of the ellipse inscribed in rect, with angles in degrees as in GDI+; the
        /// rectangle is converted by the helper for the current output.
        /// </summary>
        protected void DrawArc(Pen pen, Rectangle rect, float startAngle, float sweepAngle) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        // GDI: only the origin is added; angles pass through unchanged.
                        this._gdiGraphics.DrawArc(pen, this._pHelper.GdiConvert(rect), startAngle, sweepAngle);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: the pen is converted to a PDFsharp pen and the rectangle translated
                        // and scaled to PDF units, the angles unchanged.
                        this._pdfGraphics.DrawArc(pen.ToXPen(), this._pHelper.PdfConvert(rect), startAngle, sweepAngle);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point variant of the arc, with the same conversion rules.
        /// </summary>
        protected void DrawArc(Pen pen, RectangleF rect, float startAngle, float sweepAngle) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawArc(pen, this._pHelper.GdiConvert(rect), startAngle, sweepAngle);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawArc(pen.ToXPen(), this._pHelper.PdfConvert(rect), startAngle, sweepAngle);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Builds an integer rectangle and delegates, so the mode switch and conversion happen
        /// once, in the Rectangle overload.
        /// </summary>
        protected void DrawArc(Pen pen, int xCoord, int yCoord, int width, int height, int startAngle, int sweepAngle) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            var rect = new Rectangle(xCoord, yCoord, width, height);
            this.DrawArc(pen, rect, startAngle, sweepAngle);
        }

        /// <summary>
        /// Builds a RectangleF and delegates to the floating-point overload.
        /// </summary>
        protected void DrawArc(Pen pen, float xCoord, float yCoord, float width, float height, float startAngle, float sweepAngle) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            var rect = new RectangleF(xCoord, yCoord, width, height);
            this.DrawArc(pen, rect, startAngle, sweepAngle);
        }

        #endregion

        #region DrawBezier

        /// <summary>
        /// Draws a cubic Bezier curve from pt1 to pt4 with pt2 and pt3 as control points; each
        /// point is converted separately for the current output.
        /// </summary>
        protected void DrawBezier(Pen pen, Point pt1, Point pt2, Point pt3, Point pt4) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        // GDI: each of the four points is shifted by the helper's origin.
                        this._gdiGraphics.DrawBezier(pen, this._pHelper.GdiConvert(pt1), this._pHelper.GdiConvert(pt2), this._pHelper.GdiConvert(pt3), this._pHelper.GdiConvert(pt4));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: each point is shifted and scaled, so the curve keeps its shape at
                        // PDF size.
                        this._pdfGraphics.DrawBezier(pen.ToXPen(), this._pHelper.PdfConvert(pt1), this._pHelper.PdfConvert(pt2), this._pHelper.PdfConvert(pt3), this._pHelper.PdfConvert(pt4));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point version of the single Bezier, with identical conversion rules.
        /// </summary>
        protected void DrawBezier(Pen pen, PointF pt1, PointF pt2, PointF pt3, PointF pt4) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawBezier(pen, this._pHelper.GdiConvert(pt1), this._pHelper.GdiConvert(pt2), this._pHelper.GdiConvert(pt3), this._pHelper.GdiConvert(pt4));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawBezier(pen.ToXPen(), this._pHelper.PdfConvert(pt1), this._pHelper.PdfConvert(pt2), this._pHelper.PdfConvert(pt3), this._pHelper.PdfConvert(pt4));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Assembles the four points from coordinates and delegates to the PointF overload.
        /// </summary>
        protected void DrawBezier(Pen pen, float x1, float y1, float x2, float y2, float x3, float y3, float x4, float y4) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            var pt1 = new PointF(x1, y1);
            var pt2 = new PointF(x2, y2);
            var pt3 = new PointF(x3, y3);
            var pt4 = new PointF(x4, y4);
            this.DrawBezier(pen, pt1, pt2, pt3, pt4);
        }

        #endregion

        #region DrawBeziers

        /// <summary>
        /// Draws a chain of Bezier curves where each segment reuses the previous end point; GDI+
        /// needs 4, 7, 10 and so on points, that is 1 + 3n.
        /// </summary>
        protected void DrawBeziers(Pen pen, Point[] points) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        // The whole array is converted to a new array first; the caller's array is
                        // left as it is.
                        this._gdiGraphics.DrawBeziers(pen, this._pHelper.GdiConvert(points));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: the converted points go to PDFsharp's own Bezier chain drawing with
                        // the converted pen.
                        this._pdfGraphics.DrawBeziers(pen.ToXPen(), this._pHelper.PdfConvert(points));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point version of the Bezier chain.
        /// </summary>
        protected void DrawBeziers(Pen pen, PointF[] points) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawBeziers(pen, this._pHelper.GdiConvert(points));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawBeziers(pen.ToXPen(), this._pHelper.PdfConvert(points));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        #endregion

        #region DrawClosedCurve

        /// <summary>
        /// Draws a closed cardinal spline through all points, joining the last point back to the
        /// first.
        /// </summary>
        protected void DrawClosedCurve(Pen pen, Point[] points) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        // GDI: the default tension of GDI+ applies.
                        this._gdiGraphics.DrawClosedCurve(pen, this._pHelper.GdiConvert(points));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: the converted pen and points go to PDFsharp's closed-curve drawing.
                        this._pdfGraphics.DrawClosedCurve(pen.ToXPen(), this._pHelper.PdfConvert(points));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point version of the closed curve.
        /// </summary>
        protected void DrawClosedCurve(Pen pen, PointF[] points) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawClosedCurve(pen, this._pHelper.GdiConvert(points));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawClosedCurve(pen.ToXPen(), this._pHelper.PdfConvert(points));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }

        }

        /// <summary>
        /// Closed curve with explicit tension and fill mode; a tension of 0 gives straight segments
        /// between the points.
        /// </summary>
        protected void DrawClosedCurve(Pen pen, Point[] points, float tension, FillMode fillmode) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawClosedCurve(pen, this._pHelper.GdiConvert(points), tension, fillmode);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: a null brush means the curve is only outlined, so this draws the
                        // same result as the GDI call; the fill mode is mapped to PDFsharp's enum.
                        this._pdfGraphics.DrawClosedCurve(pen.ToXPen(), null, this._pHelper.PdfConvert(points), fillmode.ToXFillMode(), tension);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point version with tension and fill mode.
        /// </summary>
        protected void DrawClosedCurve(Pen pen, PointF[] points, float tension, FillMode fillmode) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawClosedCurve(pen, this._pHelper.GdiConvert(points), tension, fillmode);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // As in the integer overload, the null brush keeps the PDF output an
                        // outline only.
                        this._pdfGraphics.DrawClosedCurve(pen.ToXPen(), null, this._pHelper.PdfConvert(points), fillmode.ToXFillMode(), tension);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        #endregion

        #region DrawCurve

        /// <summary>
        /// Draws an open cardinal spline through the points, using the default tension of 0.5 in
        /// GDI+.
        /// </summary>
        protected void DrawCurve(Pen pen, Point[] points) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        // The converted array is a copy; the original points stay in report
                        // coordinates.
                        this._gdiGraphics.DrawCurve(pen, this._pHelper.GdiConvert(points));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawCurve(pen.ToXPen(), this._pHelper.PdfConvert(points));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point version of the open curve.
        /// </summary>
        protected void DrawCurve(Pen pen, PointF[] points) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawCurve(pen, this._pHelper.GdiConvert(points));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawCurve(pen.ToXPen(), this._pHelper.PdfConvert(points));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Open curve with explicit tension; 0 draws straight segments and larger values round the
        /// curve more.
        /// </summary>
        protected void DrawCurve(Pen pen, Point[] points, float tension) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawCurve(pen, this._pHelper.GdiConvert(points), tension);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: tension is passed on unchanged to PDFsharp's curve drawing.
                        this._pdfGraphics.DrawCurve(pen.ToXPen(), this._pHelper.PdfConvert(points), tension);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point version with tension.
        /// </summary>
        protected void DrawCurve(Pen pen, PointF[] points, float tension) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawCurve(pen, this._pHelper.GdiConvert(points), tension);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawCurve(pen.ToXPen(), this._pHelper.PdfConvert(points), tension);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Draws only numberOfSegments segments starting at point index offset; this form exists
        /// for GDI only.
        /// </summary>
        protected void DrawCurve(Pen pen, PointF[] points, int offset, int numberOfSegments) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawCurve(pen, this._pHelper.GdiConvert(points), offset, numberOfSegments);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF output cannot draw a partial curve here, so it fails with
                        // NotSupportedException naming this method.
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Partial curve with tension; GDI only, as PDF throws.
        /// </summary>
        protected void DrawCurve(Pen pen, Point[] points, int offset, int numberOfSegments, float tension) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawCurve(pen, this._pHelper.GdiConvert(points), offset, numberOfSegments, tension);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point partial curve with tension; GDI only.
        /// </summary>
        protected void DrawCurve(Pen pen, PointF[] points, int offset, int numberOfSegments, float tension) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawCurve(pen, this._pHelper.GdiConvert(points), offset, numberOfSegments, tension);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        #endregion

        #region DrawEllipse

        /// <summary>
        /// Draws the outline of the ellipse inscribed in rect.
        /// </summary>
        protected void DrawEllipse(Pen pen, Rectangle rect) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawEllipse(pen, this._pHelper.GdiConvert(rect));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: the rectangle is translated and scaled, so the ellipse keeps its
                        // proportions.
                        this._pdfGraphics.DrawEllipse(pen.ToXPen(), this._pHelper.PdfConvert(rect));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point version of the ellipse outline.
        /// </summary>
        protected void DrawEllipse(Pen pen, RectangleF rect) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawEllipse(pen, this._pHelper.GdiConvert(rect));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawEllipse(pen.ToXPen(), this._pHelper.PdfConvert(rect));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Builds the rectangle from coordinates and delegates.
        /// </summary>
        protected void DrawEllipse(Pen pen, int xCoord, int yCoord, int width, int height) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            var rect = new Rectangle(xCoord, yCoord, width, height);
            this.DrawEllipse(pen, rect);
        }

        /// <summary>
        /// Floating-point coordinates, delegating to the RectangleF overload.
        /// </summary>
        protected void DrawEllipse(Pen pen, float xCoord, float yCoord, float width, float height) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            var rect = new RectangleF(xCoord, yCoord, width, height);
            this.DrawEllipse(pen, rect);
        }

        #endregion

        #region DrawIcon

        /// <summary>
        /// Draws an icon stretched to targetRect; supported in GDI mode only.
        /// </summary>
        protected void DrawIcon(Icon icon, Rectangle targetRect) {
            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        // GDI: only the rectangle's location moves; the icon is scaled to its
                        // size.
                        this._gdiGraphics.DrawIcon(icon, this._pHelper.GdiConvert(targetRect));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // Icons are not rendered to PDF; the call fails with
                        // NotSupportedException.
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Draws an icon at its own size with its top-left corner at the given point; GDI only.
        /// </summary>
        protected void DrawIcon(Icon icon, int xCoord, int yCoord) {
            // The point is converted before the switch, so this line needs the helper of the
            // current page in every mode, including those that then throw.
            var pt = this._pHelper.GdiConvert(new Point(xCoord, yCoord));

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawIcon(icon, pt.X, pt.Y);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Draws an icon at its own size inside targetRect, clipped rather than stretched; GDI
        /// only.
        /// </summary>
        protected void DrawIconUnstretched(Icon icon, Rectangle targetRect) {
            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawIconUnstretched(icon, this._pHelper.GdiConvert(targetRect));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        #endregion

        #region DrawImage

        /// <summary>
        /// Draws an image into the parallelogram given by three destination points (upper-left,
        /// upper-right, lower-left); GDI only.
        /// </summary>
        protected void DrawImage(Image image, Point[] destPoints) {
            if (image == null) {
                throw new ArgumentNullException(nameof(image));
            }

            if (destPoints == null) {
                throw new ArgumentNullException(nameof(destPoints));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        // The three points are shifted by the origin; the fourth corner is derived
                        // by GDI+.
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destPoints));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Draws an image with its top-left corner at point, at the image's own size.
        /// </summary>
        protected void DrawImage(Image image, Point point) {
            if (image == null) {
                throw new ArgumentNullException(nameof(image));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(point));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: the image is converted to a PDFsharp image and placed at the
                        // translated and scaled point; its drawn size is left to PDFsharp.
                        this._pdfGraphics.DrawImage(image.ToXImage(), this._pHelper.PdfConvert(point));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Floating-point parallelogram variant; GDI only.
        /// </summary>
        protected void DrawImage(Image image, PointF[] destPoints) {
            if (destPoints == null) {
                throw new ArgumentNullException(nameof(destPoints));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destPoints));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Floating-point variant of drawing an image at a point.
        /// </summary>
        protected void DrawImage(Image image, PointF point) {
            if (image == null) {
                throw new ArgumentNullException(nameof(image));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(point));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawImage(image.ToXImage(), this._pHelper.PdfConvert(point));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Draws an image scaled to fill rect.
        /// </summary>
        protected void DrawImage(Image image, Rectangle rect) {
            if (image == null) {
                throw new ArgumentNullException(nameof(image));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(rect));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: the destination rectangle is translated and scaled, so the image
                        // covers the same part of the page as in print.
                        this._pdfGraphics.DrawImage(image.ToXImage(), this._pHelper.PdfConvert(rect));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Floating-point variant of scaling an image into a rectangle.
        /// </summary>
        protected void DrawImage(Image image, RectangleF rect) {
            if (image == null) {
                throw new ArgumentNullException(nameof(image));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(rect));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawImage(image.ToXImage(), this._pHelper.PdfConvert(rect));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Integer coordinates become a Point and the Point overload does the drawing.
        /// </summary>
        protected void DrawImage(Image image, int xCoord, int yCoord) {
            if (image == null) {
                throw new ArgumentNullException(nameof(image));
            }

            this.DrawImage(image, new Point(xCoord, yCoord));
        }

        /// <summary>
        /// Float coordinates become a PointF and the PointF overload does the drawing.
        /// </summary>
        protected void DrawImage(Image image, float xCoord, float yCoord) {
            if (image == null) {
                throw new ArgumentNullException(nameof(image));
            }

            this.DrawImage(image, new PointF(xCoord, yCoord));
        }

        /// <summary>
        /// Draws the srcRect part of the image, measured in srcUnit, into a parallelogram of three
        /// points; GDI only.
        /// </summary>
        protected void DrawImage(Image image, Point[] destPoints, Rectangle srcRect, GraphicsUnit srcUnit) {
            if (image == null) {
                throw new ArgumentNullException(nameof(image));
            }
            if (destPoints == null) {
                throw new ArgumentNullException(nameof(destPoints));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destPoints), this._pHelper.GdiConvert(srcRect), srcUnit);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Floating-point form of the cropped parallelogram drawing; GDI only.
        /// </summary>
        protected void DrawImage(Image image, PointF[] destPoints, RectangleF srcRect, GraphicsUnit srcUnit) {
            if (destPoints == null) {
                throw new ArgumentNullException(nameof(destPoints));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destPoints), this._pHelper.GdiConvert(srcRect), srcUnit);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }

        }

        /// <summary>
        /// Draws the srcRect part of the image, measured in srcUnit, scaled into destRect.
        /// </summary>
        protected void DrawImage(Image image, Rectangle destRect, Rectangle srcRect, GraphicsUnit srcUnit) {
            if (image == null) {
                throw new ArgumentNullException(nameof(image));
            }

            switch (this.PrintType) {

                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destRect), this._pHelper.GdiConvert(srcRect), srcUnit);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: only the destination goes through the helper; the source rectangle
                        // is copied field by field into an XRect and srcUnit is mapped to a
                        // PDFsharp unit.
                        this._pdfGraphics.DrawImage(image.ToXImage(), this._pHelper.PdfConvert(destRect), new XRect(srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height), srcUnit.ToXGraphicUnit());
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point variant of the cropped image drawing, supported in both modes.
        /// </summary>
        protected void DrawImage(Image image, RectangleF destRect, RectangleF srcRect, GraphicsUnit srcUnit) {
            if (image == null) {
                throw new ArgumentNullException(nameof(image));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destRect), this._pHelper.GdiConvert(srcRect), srcUnit);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: same mapping as the integer overload, with the source rectangle and
                        // unit passed to PDFsharp directly.
                        this._pdfGraphics.DrawImage(image.ToXImage(), this._pHelper.PdfConvert(destRect), new XRect(srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height), srcUnit.ToXGraphicUnit());
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Builds a RectangleF and delegates, so the image is scaled to width by height.
        /// </summary>
        protected void DrawImage(Image image, float xCoord, float yCoord, float width, float height) {
            if (image == null) {
                throw new ArgumentNullException(nameof(image));
            }

            // Both modes are covered by the RectangleF overload this calls.
            this.DrawImage(image, new RectangleF(xCoord, yCoord, width, height));
        }

        /// <summary>
        /// Cropped parallelogram drawing with image attributes such as colour remapping; GDI only.
        /// </summary>
        protected void DrawImage(Image image, Point[] destPoints, Rectangle srcRect, GraphicsUnit srcUnit, ImageAttributes imageAttr) {
            if (destPoints == null) {
                throw new ArgumentNullException(nameof(destPoints));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destPoints), srcRect, srcUnit, imageAttr);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Draws the srcRect part of the image at its own size at the given point; GDI only.
        /// </summary>
        protected void DrawImage(Image image, int xCoord, int yCoord, Rectangle srcRect, GraphicsUnit srcUnit) {
            // Converted before the switch, so it needs the page helper in every mode.
            var pt = this._pHelper.GdiConvert(new Point(xCoord, yCoord));

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, pt.X, pt.Y, srcRect, srcUnit);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }

        }

        /// <summary>
        /// Draws an image scaled into the rectangle from coordinates, building the same rectangle
        /// in each branch for its own conversion.
        /// </summary>
        protected void DrawImage(Image image, int xCoord, int yCoord, int width, int height) {
            if (image == null) {
                throw new ArgumentNullException(nameof(image));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(new Rectangle(xCoord, yCoord, width, height)));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: converted like the Rectangle overload, with the image turned into a
                        // PDFsharp image first.
                        this._pdfGraphics.DrawImage(image.ToXImage(), this._pHelper.PdfConvert(new Rectangle(xCoord, yCoord, width, height)));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Floating-point cropped parallelogram with image attributes; GDI only.
        /// </summary>
        protected void DrawImage(Image image, PointF[] destPoints, RectangleF srcRect, GraphicsUnit srcUnit, ImageAttributes imageAttr) {
            if (destPoints == null) {
                throw new ArgumentNullException(nameof(destPoints));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destPoints), this._pHelper.GdiConvert(srcRect), srcUnit, imageAttr);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Float version of drawing a cropped region at its own size; GDI only, with the point
        /// converted before the switch.
        /// </summary>
        protected void DrawImage(Image image, float xCoord, float yCoord, RectangleF srcRect, GraphicsUnit srcUnit) {
            var pt = this._pHelper.GdiConvert(new PointF(xCoord, yCoord));

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, pt.X, pt.Y, srcRect, srcUnit);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Cropped parallelogram with attributes and an abort callback that GDI+ may call while
        /// drawing; GDI only.
        /// </summary>
        protected void DrawImage(Image image, Point[] destPoints, Rectangle srcRect, GraphicsUnit srcUnit, ImageAttributes imageAttr, Graphics.DrawImageAbort callback) {
            if (destPoints == null) {
                throw new ArgumentNullException(nameof(destPoints));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destPoints), this._pHelper.GdiConvert(srcRect), srcUnit, imageAttr, callback);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }

        }

        /// <summary>
        /// Floating-point form with attributes and abort callback; GDI only.
        /// </summary>
        protected void DrawImage(Image image, PointF[] destPoints, RectangleF srcRect, GraphicsUnit srcUnit, ImageAttributes imageAttr, Graphics.DrawImageAbort callback) {
            if (destPoints == null) {
                throw new ArgumentNullException(nameof(destPoints));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destPoints), this._pHelper.GdiConvert(srcRect), srcUnit, imageAttr, callback);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Adds callbackData, passed unchanged to the abort callback; GDI only.
        /// </summary>
        protected void DrawImage(Image image, Point[] destPoints, Rectangle srcRect, GraphicsUnit srcUnit, ImageAttributes imageAttr, Graphics.DrawImageAbort callback, int callbackData) {
            if (destPoints == null) {
                throw new ArgumentNullException(nameof(destPoints));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destPoints), this._pHelper.GdiConvert(srcRect), srcUnit, imageAttr, callback, callbackData);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Scales a source region given as float coordinates into destRect; GDI only.
        /// </summary>
        protected void DrawImage(Image image, Rectangle destRect, float srcX, float srcY, float srcWidth, float srcHeight, GraphicsUnit srcUnit) {
            // The source rectangle is built and converted before the switch, so the page helper
            // must exist even for modes that throw.
            var srcRect = this._pHelper.GdiConvert(new RectangleF(srcX, srcY, srcWidth, srcHeight));

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destRect), srcRect.X, srcRect.Y, 
                            srcRect.Width, srcRect.Height, srcUnit);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Floating-point parallelogram with attributes, callback and callback data; GDI only.
        /// </summary>
        protected void DrawImage(Image image, PointF[] destPoints, RectangleF srcRect, GraphicsUnit srcUnit, ImageAttributes imageAttr, Graphics.DrawImageAbort callback, int callbackData) {
            if (destPoints == null) {
                throw new ArgumentNullException(nameof(destPoints));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destPoints), this._pHelper.GdiConvert(srcRect), srcUnit, imageAttr, callback, callbackData);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Integer source region scaled into destRect; the source is built as a RectangleF and
        /// passed to GDI+ as floats.
        /// </summary>
        protected void DrawImage(Image image, Rectangle destRect, int srcX, int srcY, int srcWidth, int srcHeight, GraphicsUnit srcUnit) {
            var srcRect = this._pHelper.GdiConvert(new RectangleF(srcX, srcY, srcWidth, srcHeight));

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destRect), 
                            srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height, srcUnit);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }

        }

        /// <summary>
        /// Integer source region with image attributes, scaled into destRect; GDI only.
        /// </summary>
        protected void DrawImage(Image image, Rectangle destRect, int srcX, int srcY, int srcWidth, int srcHeight, GraphicsUnit srcUnit, ImageAttributes imageAttr) {
            var srcRect = this._pHelper.GdiConvert(new RectangleF(srcX, srcY, srcWidth, srcHeight));

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destRect), srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height, srcUnit, imageAttr);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }

        }

        /// <summary>
        /// Float source region with image attributes, scaled into destRect; GDI only.
        /// </summary>
        protected void DrawImage(Image image, Rectangle destRect, float srcX, float srcY, float srcWidth, float srcHeight, GraphicsUnit srcUnit, ImageAttributes imageAttrs) {
            var srcRect = this._pHelper.GdiConvert(new RectangleF(srcX, srcY, srcWidth, srcHeight));

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destRect), srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height, srcUnit, imageAttrs);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Integer source region with attributes and abort callback; GDI only.
        /// </summary>
        protected void DrawImage(Image image, Rectangle destRect, int srcX, int srcY, int srcWidth, int srcHeight, GraphicsUnit srcUnit, ImageAttributes imageAttr,
                                 Graphics.DrawImageAbort callback) {
            var srcRect = this._pHelper.GdiConvert(new RectangleF(srcX, srcY, srcWidth, srcHeight));

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destRect), srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height, srcUnit, imageAttr, callback);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Float source region with attributes and abort callback; GDI only.
        /// </summary>
        protected void DrawImage(Image image, Rectangle destRect, float srcX, float srcY, float srcWidth, float srcHeight, GraphicsUnit srcUnit, ImageAttributes imageAttrs,
                                 Graphics.DrawImageAbort callback) {
            var srcRect = this._pHelper.GdiConvert(new RectangleF(srcX, srcY, srcWidth, srcHeight));

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destRect), srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height, srcUnit, imageAttrs, callback);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }

        }

        /// <summary>
        /// Integer source region with attributes, callback and a pointer-sized callback data; GDI
        /// only.
        /// </summary>
        protected void DrawImage(Image image, Rectangle destRect, int srcX, int srcY, int srcWidth, int srcHeight, GraphicsUnit srcUnit, ImageAttributes imageAttrs, Graphics.DrawImageAbort callback, IntPtr callbackData) {

            var srcRect = this._pHelper.GdiConvert(new RectangleF(srcX, srcY, srcWidth, srcHeight));

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destRect),
                            srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height, srcUnit, imageAttrs, callback, callbackData);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Float source region with attributes, callback and pointer-sized callback data; GDI only.
        /// </summary>
        protected void DrawImage(Image image, Rectangle destRect, float srcX, float srcY, float srcWidth, float srcHeight, GraphicsUnit srcUnit, ImageAttributes imageAttrs,
                                 Graphics.DrawImageAbort callback, IntPtr callbackData) {

            var srcRect = this._pHelper.GdiConvert(new RectangleF(srcX, srcY, srcWidth, srcHeight));

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImage(image, this._pHelper.GdiConvert(destRect),
                            srcRect.X, srcRect.Y, srcRect.Width, srcRect.Height, srcUnit, imageAttrs, callback, callbackData);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        #endregion

        #region DrawImageUnscaled

        /// <summary>
        /// Draws an image at its own size with its top-left corner at point; GDI only.
        /// </summary>
        protected void DrawImageUnscaled(Image image, Point point) {
            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImageUnscaled(image, this._pHelper.GdiConvert(point));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }
                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Draws an image at its own size at rect's location; GDI only.
        /// </summary>
        protected void DrawImageUnscaled(Image image, Rectangle rect) {
            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImageUnscaled(image, this._pHelper.GdiConvert(rect));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Integer coordinates wrapped into a Point; GDI only through the Point overload.
        /// </summary>
        protected void DrawImageUnscaled(Image image, int xCoord, int yCoord) {
            this.DrawImageUnscaled(image, new Point(xCoord, yCoord));
        }

        /// <summary>
        /// Coordinates wrapped into a Rectangle; GDI only through the Rectangle overload.
        /// </summary>
        protected void DrawImageUnscaled(Image image, int xCoord, int yCoord, int width, int height) {
            this.DrawImageUnscaled(image, new Rectangle(xCoord, yCoord, width, height));
        }

        #endregion

        #region DrawImageUnscaledAndClipped

        /// <summary>
        /// Draws an image unscaled and clips whatever falls outside rect; GDI only.
        /// </summary>
        protected void DrawImageUnscaledAndClipped(Image image, Rectangle rect) {
            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawImageUnscaledAndClipped(image, this._pHelper.GdiConvert(rect));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        throw new NotSupportedException(BaseEtat_PDF_NotSupportedException.ToFormatInvariant(MethodBase.GetCurrentMethod()));
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        #endregion

        #region DrawLine

        /// <summary>
        /// Draws a straight line between two points, each converted for the current output;
        /// PrintTableau and DrawCurvedRectangle build their borders from these calls.
        /// </summary>
        protected void DrawLine(Pen pen, Point pt1, Point pt2) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        // GDI: both end points are shifted by the origin, zero when
                        // OriginAtMargins is used.
                        this._gdiGraphics.DrawLine(pen, this._pHelper.GdiConvert(pt1), this._pHelper.GdiConvert(pt2));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: both end points are shifted by the margin origin and scaled, and
                        // the pen is converted, including its width.
                        this._pdfGraphics.DrawLine(pen.ToXPen(), this._pHelper.PdfConvert(pt1), this._pHelper.PdfConvert(pt2));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point version of the line.
        /// </summary>
        protected void DrawLine(Pen pen, PointF pt1, PointF pt2) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawLine(pen, this._pHelper.GdiConvert(pt1), this._pHelper.GdiConvert(pt2));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawLine(pen.ToXPen(), this._pHelper.PdfConvert(pt1), this._pHelper.PdfConvert(pt2));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Integer coordinates become two Points for the Point overload.
        /// </summary>
        protected void DrawLine(Pen pen, int x1, int y1, int x2, int y2) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            var pt1 = new Point(x1, y1);
            var pt2 = new Point(x2, y2);
            this.DrawLine(pen, pt1, pt2);
        }

        /// <summary>
        /// Float coordinates become two PointFs; PrintTableau and the rounded rectangle draw
        /// through this overload.
        /// </summary>
        protected void DrawLine(Pen pen, float x1, float y1, float x2, float y2) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            var pt1 = new PointF(x1, y1);
            var pt2 = new PointF(x2, y2);
            this.DrawLine(pen, pt1, pt2);
        }

        #endregion

        #region DrawLines

        /// <summary>
        /// Draws connected line segments through all points in order, without closing the shape.
        /// </summary>
        protected void DrawLines(Pen pen, Point[] points) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        // The converted copy keeps the same order, so the segments connect the
                        // same points as given.
                        this._gdiGraphics.DrawLines(pen, this._pHelper.GdiConvert(points));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawLines(pen.ToXPen(), this._pHelper.PdfConvert(points));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point version of the polyline.
        /// </summary>
        protected void DrawLines(Pen pen, PointF[] points) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawLines(pen, this._pHelper.GdiConvert(points));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawLines(pen.ToXPen(), this._pHelper.PdfConvert(points));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        #endregion

        #region DrawPath

        /// <summary>
        /// Draws the outline of a GraphicsPath; both outputs convert the path through the helper
        /// first.
        /// </summary>
        protected void DrawPath(Pen pen, GraphicsPath path) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (path == null) {
                throw new ArgumentNullException(nameof(path));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        // GDI: the helper translates the given path itself and returns the same
                        // instance, so the caller's path carries the origin offset after the call.
                        this._gdiGraphics.DrawPath(pen, this._pHelper.GdiConvert(path));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: the helper rebuilds the path as straight segments through its
                        // points, keeping its fill mode.
                        this._pdfGraphics.DrawPath(pen.ToXPen(), this._pHelper.PdfConvert(path));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        #endregion

        #region DrawPie

        /// <summary>
        /// Draws the outline of a pie slice of the ellipse inscribed in rect, angles in degrees.
        /// </summary>
        protected void DrawPie(Pen pen, Rectangle rect, float startAngle, float sweepAngle) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawPie(pen, this._pHelper.GdiConvert(rect), startAngle, sweepAngle);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: angles pass through unchanged; only the rectangle and pen are
                        // converted.
                        this._pdfGraphics.DrawPie(pen.ToXPen(), this._pHelper.PdfConvert(rect), startAngle, sweepAngle);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point version of the pie outline.
        /// </summary>
        protected void DrawPie(Pen pen, RectangleF rect, float startAngle, float sweepAngle) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawPie(pen, this._pHelper.GdiConvert(rect), startAngle, sweepAngle);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawPie(pen.ToXPen(), this._pHelper.PdfConvert(rect), startAngle, sweepAngle);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Integer coordinates and angles wrapped into a Rectangle; the angles widen to float.
        /// </summary>
        protected void DrawPie(Pen pen, int xCoord, int yCoord, int width, int height, int startAngle, int sweepAngle) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            this.DrawPie(pen, new Rectangle(xCoord, yCoord, width, height), startAngle, sweepAngle);
        }

        /// <summary>
        /// Float coordinates wrapped into a RectangleF.
        /// </summary>
        protected void DrawPie(Pen pen, float xCoord, float yCoord, float width, float height, float startAngle, float sweepAngle) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            this.DrawPie(pen, new RectangleF(xCoord, yCoord, width, height), startAngle, sweepAngle);
        }

        #endregion

        #region DrawPolygon

        /// <summary>
        /// Draws a closed polygon outline through the points, joining the last one back to the
        /// first.
        /// </summary>
        protected void DrawPolygon(Pen pen, Point[] points) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawPolygon(pen, this._pHelper.GdiConvert(points));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: PDFsharp's polygon with the converted pen and points.
                        this._pdfGraphics.DrawPolygon(pen.ToXPen(), this._pHelper.PdfConvert(points));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point version of the polygon outline.
        /// </summary>
        protected void DrawPolygon(Pen pen, PointF[] points) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawPolygon(pen, this._pHelper.GdiConvert(points));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawPolygon(pen.ToXPen(), this._pHelper.PdfConvert(points));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        #endregion

        #region DrawRectangle

        /// <summary>
        /// Draws a rectangle outline.
        /// </summary>
        protected void DrawRectangle(Pen pen, Rectangle rect) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawRectangle(pen, this._pHelper.GdiConvert(rect));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawRectangle(pen.ToXPen(), this._pHelper.PdfConvert(rect));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point rectangle outline; the GDI branch rounds to whole units first.
        /// </summary>
        protected void DrawRectangle(Pen pen, RectangleF rect) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        // Example: (10.4, 10.6, 50.7, 20.2) is rounded to (10, 11, 51, 20) before
                        // the origin is added.
                        this._gdiGraphics.DrawRectangle(pen, this._pHelper.GdiConvert(Rectangle.Round(rect)));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF keeps the fractional values, so the two outputs can differ by up to
                        // half a unit per edge.
                        this._pdfGraphics.DrawRectangle(pen.ToXPen(), this._pHelper.PdfConvert(rect));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Integer coordinates go to the Rectangle overload.
        /// </summary>
        protected void DrawRectangle(Pen pen, int xCoord, int yCoord, int width, int height) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            this.DrawRectangle(pen, new Rectangle(xCoord, yCoord, width, height));
        }

        /// <summary>
        /// Float coordinates go to the RectangleF overload, which rounds in GDI mode.
        /// </summary>
        protected void DrawRectangle(Pen pen, float xCoord, float yCoord, float width, float height) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            this.DrawRectangle(pen, new RectangleF(xCoord, yCoord, width, height));
        }

        /// <summary>
        /// Draws each rectangle in turn through DrawRectangle, so each one is converted and drawn
        /// separately.
        /// </summary>
        protected void DrawRectangles(Pen pen, Rectangle[] rects) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (rects == null) {
                throw new ArgumentNullException(nameof(rects));
            }

            // An empty array draws nothing and returns early.
            if (rects.Length == 0) {
                return;
            }

            for (int i = 0, loopTo = rects.Length - 1; i <= loopTo; i++) {
                this.DrawRectangle(pen, rects[i]);
            }
        }

        /// <summary>
        /// Floating-point version; each element goes through the RectangleF overload and its GDI
        /// rounding.
        /// </summary>
        protected void DrawRectangles(Pen pen, RectangleF[] rects) {
            if (pen == null) {
                throw new ArgumentNullException(nameof(pen));
            }

            if (rects == null) {
                throw new ArgumentNullException(nameof(rects));
            }

            if (rects.Length == 0) {
                return;
            }

            for (int i = 0, loopTo = rects.Length - 1; i <= loopTo; i++) {
                this.DrawRectangle(pen, rects[i]);
            }
        }
        #endregion

        #region DrawString

        /// <summary>
        /// Draws text in PDF mode inside layoutRectangle: horizontal alignment is handed to
        /// PDFsharp's text formatter, while vertical alignment is computed here from the measured
        /// height.
        /// </summary>
        private void DrawStringForPdf(string text, Font font, Brush brush, RectangleF layoutRectangle, StringFormat format) {
            // Null or empty text draws nothing and skips the measurement.
            if (string.IsNullOrEmpty(text)) {
                return;
            }

            // A new formatter per call, bound to the current page's PDF graphics.
            var tf = new XTextFormatter(this._pdfGraphics);

            // Measured with the GDI graphics of the page, wrapped to the layout width, so the
            // height reflects wrapped lines.
            SizeF strSize = this.PdfMeasureString(text, font, layoutRectangle.Width, format);

            // Maps StringAlignment to paragraph alignment: Far to right, Center to center, Near
            // and any other value to left.
            switch (format.Alignment) {
                case StringAlignment.Far: {
                        tf.Alignment = XParagraphAlignment.Right;
                        break;
                    }

                case StringAlignment.Center: {
                        tf.Alignment = XParagraphAlignment.Center;
                        break;
                    }

                case StringAlignment.Near: {
                        tf.Alignment = XParagraphAlignment.Left;
                        break;
                    }

                default: {
                        tf.Alignment = XParagraphAlignment.Left;
                        break;
                    }

            }

            // Vertical placement starts at the top of the box; the formatter itself is always
            // given TopLeft below.
            var yCoord = layoutRectangle.Y;

            // Text as tall as the box or taller is left at the top; only shorter text is moved
            // down.
            if (!(strSize.Height >= layoutRectangle.Height)) {
                // Example: box height 100 and text height 30 leave a gap of 70.
                var diff = layoutRectangle.Height - strSize.Height;

                if (format.LineAlignment == StringAlignment.Center) {
                    // Center moves the text down by half the gap, 35 in the example.
                    yCoord += diff / 2f;
                }
                else if (format.LineAlignment == StringAlignment.Far) {
                    // Far moves it down by the whole gap, 70 in the example, so its bottom meets
                    // the box bottom.
                    yCoord += diff;
                }
            }

            // Only Y is shifted; the box keeps its full height, so the formatter still has room
            // for all wrapped lines.
            var layoutR = new RectangleF(layoutRectangle.X, yCoord, layoutRectangle.Width, layoutRectangle.Height);

            // The shifted box is translated and scaled by the helper; font and brush are converted
            // to PDFsharp equivalents.
            tf.DrawString(text, font.ToXFont(), brush.ToXSolidBrush(), this._pHelper.PdfConvert(layoutR), XStringFormats.TopLeft);
        }

        /// <summary>
        /// Builds a layout box for text drawn at a point in PDF mode, running from the point to the
        /// right and bottom edges of the page.
        /// </summary>
        private RectangleF PdfLayoutFromPoint(PointF point) {
            var pageSize = this._pdfGraphics.PageSize;
            // Page width in points is turned into inches and then into report units. Example: 595
            // points is about 8.26 inches, so 826 units at 100 per inch, minus an origin X of 100,
            // gives about 726.
            var width = (float)(XUnit.FromPoint(pageSize.Width).Inch * this._pHelper.DpiResolution) - this._pHelper.Origin.X;
            var height = (float)(XUnit.FromPoint(pageSize.Height).Inch * this._pHelper.DpiResolution) - this._pHelper.Origin.Y;
            // With the point at X 50 the example box is about 676 wide; the height follows the
            // same rule from the page height and origin Y.
            return new RectangleF(point.X, point.Y, width - point.X, height - point.Y);
        }

        /// <summary>
        /// Point form of DrawString; the point is widened to PointF and drawn without a format.
        /// </summary>
        protected void DrawString(string text, Font font, Brush brush, Point point) {
            if (font == null) {
                throw new ArgumentNullException(nameof(font));
            }

            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            this.DrawString(text, font, brush, point.ToPointF());
        }

        /// <summary>
        /// Rectangle form widened to RectangleF; text wraps inside it.
        /// </summary>
        protected void DrawString(string text, Font font, Brush brush, Rectangle layoutRectangle) {
            if (font == null) {
                throw new ArgumentNullException(nameof(font));
            }
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }
            this.DrawString(text, font, brush, layoutRectangle.ToRectangleF());
        }

        /// <summary>
        /// Point form with an explicit format, widened to PointF.
        /// </summary>
        protected void DrawString(string text, Font font, Brush brush, Point point, StringFormat format) {
            if (font == null) {
                throw new ArgumentNullException(nameof(font));
            }

            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (format == null) {
                throw new ArgumentNullException(nameof(format));
            }

            this.DrawString(text, font, brush, point.ToPointF(), format);
        }

        /// <summary>
        /// Rectangle form with an explicit format, widened to RectangleF.
        /// </summary>
        protected void DrawString(string text, Font font, Brush brush, Rectangle layoutRectangle, StringFormat format) {
            if (font == null) {
                throw new ArgumentNullException(nameof(font));
            }

            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (format == null) {
                throw new ArgumentNullException(nameof(format));
            }

            this.DrawString(text, font, brush, layoutRectangle.ToRectangleF(), format);
        }

        /// <summary>
        /// Integer coordinates become a PointF.
        /// </summary>
        protected void DrawString(string text, Font font, Brush brush, int xCoord, int yCoord) {
            if (font == null) {
                throw new ArgumentNullException(nameof(font));
            }

            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            this.DrawString(text, font, brush, new PointF(xCoord, yCoord));
        }

        /// <summary>
        /// Integer coordinates with a format become a PointF.
        /// </summary>
        protected void DrawString(string text, Font font, Brush brush, int xCoord, int yCoord, StringFormat format) {
            if (font == null) {
                throw new ArgumentNullException(nameof(font));
            }

            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (format == null) {
                throw new ArgumentNullException(nameof(format));
            }

            this.DrawString(text, font, brush, new PointF(xCoord, yCoord), format);
        }

        /// <summary>
        /// Draws text at a point; in PDF mode the point becomes a box reaching to the page edges so
        /// the formatter has room to lay the text out.
        /// </summary>
        protected void DrawString(string text, Font font, Brush brush, PointF point) {
            if (font == null) {
                throw new ArgumentNullException(nameof(font));
            }
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }
            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        // GDI: the point is shifted by the origin and GDI+ draws unwrapped text
                        // from there.
                        this._gdiGraphics.DrawString(text, font, brush, this._pHelper.GdiConvert(point));
                        break;
                    }
                case EtatPrintType.Pdf: {
                        // The box starts at the point in report coordinates; DrawStringForPdf
                        // converts it later.
                        var layout = this.PdfLayoutFromPoint(point);
                        // Top-left alignment reproduces GDI's default placement of text drawn at a
                        // point.
                        this.DrawStringForPdf(text, font, brush, layout, this.TxtAlignTopLeft);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Draws text wrapped inside a rectangle with the default top-left placement.
        /// </summary>
        protected void DrawString(string text, Font font, Brush brush, RectangleF layoutRectangle) {
            if (font == null) {
                throw new ArgumentNullException(nameof(font));
            }

            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawString(text, font, brush, this._pHelper.GdiConvert(layoutRectangle));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: the box is passed in report coordinates and converted inside
                        // DrawStringForPdf.
                        this.DrawStringForPdf(text, font, brush, layoutRectangle, this.TxtAlignTopLeft);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Text at a point with a caller format; in PDF mode the alignment applies inside the box
        /// from the point to the page edges.
        /// </summary>
        protected void DrawString(string text, Font font, Brush brush, PointF point, StringFormat format) {
            if (font == null) {
                throw new ArgumentNullException(nameof(font));
            }

            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (format == null) {
                throw new ArgumentNullException(nameof(format));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawString(text, font, brush, this._pHelper.GdiConvert(point), format);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        var layout = this.PdfLayoutFromPoint(point);
                        // Example: a Far alignment places the text against the right edge of the
                        // page box, not against the given point.
                        this.DrawStringForPdf(text, font, brush, layout, format);
                        break;
                    }
                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Text inside a rectangle with a caller format; PrintBasDePage draws its footer through
        /// this overload.
        /// </summary>
        protected void DrawString(string text, Font font, Brush brush, RectangleF layoutRectangle, StringFormat format) {
            if (font == null) {
                throw new ArgumentNullException(nameof(font));
            }

            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (format == null) {
                throw new ArgumentNullException(nameof(format));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.DrawString(text, font, brush, this._pHelper.GdiConvert(layoutRectangle), format);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: the horizontal alignment and the line alignment both apply inside
                        // the rectangle, as handled by DrawStringForPdf.
                        this.DrawStringForPdf(text, font, brush, layoutRectangle, format);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Float coordinates become a PointF with no format.
        /// </summary>
        protected void DrawString(string text, Font font, Brush brush, float xCoord, float yCoord) {
            if (font == null) {
                throw new ArgumentNullException(nameof(font));
            }

            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            this.DrawString(text, font, brush, new PointF(xCoord, yCoord));
        }

        /// <summary>
        /// Float coordinates with a format become a PointF.
        /// </summary>
        protected void DrawString(string text, Font font, Brush brush, float xCoord, float yCoord, StringFormat format) {
            if (font == null) {
                throw new ArgumentNullException(nameof(font));
            }

            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (format == null) {
                throw new ArgumentNullException(nameof(format));
            }

            this.DrawString(text, font, brush, new PointF(xCoord, yCoord), format);
        }

        #endregion

        #region FillClosedCurve

        /// <summary>
        /// Fills a closed cardinal spline through the points with the brush.
        /// </summary>
        protected void FillClosedCurve(Brush brush, Point[] points) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillClosedCurve(brush, this._pHelper.GdiConvert(points));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: calling PDFsharp's closed-curve drawing with only a brush fills the
                        // shape without an outline.
                        this._pdfGraphics.DrawClosedCurve(brush.ToXSolidBrush(), this._pHelper.PdfConvert(points));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point fill of a closed curve.
        /// </summary>
        protected void FillClosedCurve(Brush brush, PointF[] points) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillClosedCurve(brush, this._pHelper.GdiConvert(points));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawClosedCurve(brush.ToXSolidBrush(), this._pHelper.PdfConvert(points));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Closed-curve fill with an explicit fill mode, which decides how self-overlapping regions
        /// are filled.
        /// </summary>
        protected void FillClosedCurve(Brush brush, Point[] points, FillMode fillmode) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillClosedCurve(brush, this._pHelper.GdiConvert(points), fillmode);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // The fill mode is mapped to PDFsharp's enum so both outputs fill
                        // overlapping regions alike.
                        this._pdfGraphics.DrawClosedCurve(brush.ToXSolidBrush(), this._pHelper.PdfConvert(points), fillmode.ToXFillMode());
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Floating-point fill with fill mode.
        /// </summary>
        protected void FillClosedCurve(Brush brush, PointF[] points, FillMode fillmode) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillClosedCurve(brush, this._pHelper.GdiConvert(points), fillmode);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawClosedCurve(brush.ToXSolidBrush(), this._pHelper.PdfConvert(points), fillmode.ToXFillMode());
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Fill with fill mode and tension; a tension of 0 fills a polygon with straight edges.
        /// </summary>
        protected void FillClosedCurve(Brush brush, Point[] points, FillMode fillmode, float tension) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillClosedCurve(brush, this._pHelper.GdiConvert(points), fillmode, tension);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: fill mode and tension are passed to PDFsharp together.
                        this._pdfGraphics.DrawClosedCurve(brush.ToXSolidBrush(), this._pHelper.PdfConvert(points), fillmode.ToXFillMode(), tension);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point fill with fill mode and tension.
        /// </summary>
        protected void FillClosedCurve(Brush brush, PointF[] points, FillMode fillmode, float tension) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillClosedCurve(brush, this._pHelper.GdiConvert(points), fillmode, tension);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawClosedCurve(brush.ToXSolidBrush(), this._pHelper.PdfConvert(points), fillmode.ToXFillMode(), tension);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        #endregion

        #region FillEllipse

        /// <summary>
        /// Fills the ellipse inscribed in rect.
        /// </summary>
        protected void FillEllipse(Brush brush, Rectangle rect) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillEllipse(brush, this._pHelper.GdiConvert(rect));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: PDFsharp's ellipse drawing with only a brush fills it without an
                        // outline.
                        this._pdfGraphics.DrawEllipse(brush.ToXSolidBrush(), this._pHelper.PdfConvert(rect));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point ellipse fill.
        /// </summary>
        protected void FillEllipse(Brush brush, RectangleF rect) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillEllipse(brush, this._pHelper.GdiConvert(rect));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawEllipse(brush.ToXSolidBrush(), this._pHelper.PdfConvert(rect));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Integer coordinates go to the Rectangle overload.
        /// </summary>
        protected void FillEllipse(Brush brush, int xCoord, int yCoord, int width, int height) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            this.FillEllipse(brush, new Rectangle(xCoord, yCoord, width, height));
        }

        /// <summary>
        /// Float coordinates go to the RectangleF overload.
        /// </summary>
        protected void FillEllipse(Brush brush, float xCoord, float yCoord, float width, float height) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            this.FillEllipse(brush, new RectangleF(xCoord, yCoord, width, height));
        }

        #endregion

        #region FillPath

        /// <summary>
        /// Fills a GraphicsPath with the brush.
        /// </summary>
        protected void FillPath(Brush brush, GraphicsPath path) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (path == null) {
                throw new ArgumentNullException(nameof(path));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        // GDI: as in DrawPath, the caller's path is translated in place before it
                        // is filled.
                        this._gdiGraphics.FillPath(brush, this._pHelper.GdiConvert(path));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: the path is rebuilt as straight segments through its points and
                        // filled with the converted brush.
                        this._pdfGraphics.DrawPath(brush.ToXSolidBrush(), this._pHelper.PdfConvert(path));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        #endregion

        #region FillPie

        /// <summary>
        /// Fills a pie slice of the ellipse inscribed in rect, angles in degrees.
        /// </summary>
        protected void FillPie(Brush brush, Rectangle rect, float startAngle, float sweepAngle) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillPie(brush, this._pHelper.GdiConvert(rect), startAngle, sweepAngle);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: a brush-only pie call fills the slice without an outline.
                        this._pdfGraphics.DrawPie(brush.ToXSolidBrush(), this._pHelper.PdfConvert(rect), startAngle, sweepAngle);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point pie fill; the GDI branch rounds the rectangle first.
        /// </summary>
        protected void FillPie(Brush brush, RectangleF rect, float startAngle, float sweepAngle) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        // Example: (20.3, 5.8, 40.6, 40.6) becomes (20, 6, 41, 41) before the
                        // origin is added.
                        this._gdiGraphics.FillPie(brush, this._pHelper.GdiConvert(Rectangle.Round(rect)), startAngle, sweepAngle);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawPie(brush.ToXSolidBrush(), this._pHelper.PdfConvert(rect), startAngle, sweepAngle);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Integer coordinates wrapped into a Rectangle.
        /// </summary>
        protected void FillPie(Brush brush, int xCoord, int yCoord, int width, int height, int startAngle, int sweepAngle) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            this.FillPie(brush, new Rectangle(xCoord, yCoord, width, height), startAngle, sweepAngle);
        }

        /// <summary>
        /// Float coordinates wrapped into a RectangleF.
        /// </summary>
        protected void FillPie(Brush brush, float xCoord, float yCoord, float width, float height, float startAngle, float sweepAngle) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            this.FillPie(brush, new RectangleF(xCoord, yCoord, width, height), startAngle, sweepAngle);
        }

        #endregion

        #region FillPolygon

        /// <summary>
        /// Fills a polygon with the default fill mode.
        /// </summary>
        protected void FillPolygon(Brush brush, Point[] points) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillPolygon(brush, this._pHelper.GdiConvert(points));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF uses Alternate explicitly, matching GDI+'s default fill mode for
                        // this call, so overlapping parts are left unfilled in both outputs.
                        this._pdfGraphics.DrawPolygon(brush.ToXSolidBrush(), this._pHelper.PdfConvert(points), XFillMode.Alternate);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point polygon fill with the same Alternate default.
        /// </summary>
        protected void FillPolygon(Brush brush, PointF[] points) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillPolygon(brush, this._pHelper.GdiConvert(points));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawPolygon(brush.ToXSolidBrush(), this._pHelper.PdfConvert(points), XFillMode.Alternate);
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Polygon fill with an explicit fill mode, mapped to PDFsharp's enum for PDF.
        /// </summary>
        protected void FillPolygon(Brush brush, Point[] points, FillMode fillMode) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillPolygon(brush, this._pHelper.GdiConvert(points), fillMode);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // Winding fills every region enclosed by the outline; Alternate leaves
                        // regions crossed an even number of times empty.
                        this._pdfGraphics.DrawPolygon(brush.ToXSolidBrush(), this._pHelper.PdfConvert(points), fillMode.ToXFillMode());
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point polygon fill with fill mode.
        /// </summary>
        protected void FillPolygon(Brush brush, PointF[] points, FillMode fillMode) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (points == null) {
                throw new ArgumentNullException(nameof(points));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillPolygon(brush, this._pHelper.GdiConvert(points), fillMode);
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawPolygon(brush.ToXSolidBrush(), this._pHelper.PdfConvert(points), fillMode.ToXFillMode());
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        #endregion

        #region FillRectangle

        /// <summary>
        /// Fills a rectangle; PrintTableau shades its header row and first column through the float
        /// overload of this method.
        /// </summary>
        protected void FillRectangle(Brush brush, Rectangle rect) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillRectangle(brush, this._pHelper.GdiConvert(rect));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: a brush-only rectangle call fills without an outline.
                        this._pdfGraphics.DrawRectangle(brush.ToXSolidBrush(), this._pHelper.PdfConvert(rect));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Floating-point rectangle fill; unlike DrawRectangle, the GDI branch keeps the fractional
        /// values.
        /// </summary>
        protected void FillRectangle(Brush brush, RectangleF rect) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillRectangle(brush, this._pHelper.GdiConvert(rect));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawRectangle(brush.ToXSolidBrush(), this._pHelper.PdfConvert(rect));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }

        /// <summary>
        /// Integer coordinates go to the Rectangle overload.
        /// </summary>
        protected void FillRectangle(Brush brush, int xCoord, int yCoord, int width, int height) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            this.FillRectangle(brush, new Rectangle(xCoord, yCoord, width, height));
        }

        /// <summary>
        /// Float coordinates go to the RectangleF overload; PrintTableau relies on this one.
        /// </summary>
        protected void FillRectangle(Brush brush, float xCoord, float yCoord, float width, float height) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            this.FillRectangle(brush, new RectangleF(xCoord, yCoord, width, height));
        }
        #endregion

        #region FillRectangles

        /// <summary>
        /// Fills every rectangle of the array in one call per output.
        /// </summary>
        protected void FillRectangles(Brush brush, Rectangle[] rects) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (rects == null) {
                throw new ArgumentNullException(nameof(rects));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillRectangles(brush, this._pHelper.GdiConvert(rects));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        // PDF: the whole converted array goes to PDFsharp in one call; an empty
                        // array produces an empty converted array.
                        this._pdfGraphics.DrawRectangles(brush.ToXSolidBrush(), this._pHelper.PdfConvert(rects));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }
            }
        }

        /// <summary>
        /// Floating-point fill of several rectangles.
        /// </summary>
        protected void FillRectangles(Brush brush, RectangleF[] rects) {
            if (brush == null) {
                throw new ArgumentNullException(nameof(brush));
            }

            if (rects == null) {
                throw new ArgumentNullException(nameof(rects));
            }

            switch (this.PrintType) {
                case EtatPrintType.Gdi: {
                        this._gdiGraphics.FillRectangles(brush, this._pHelper.GdiConvert(rects));
                        break;
                    }

                case EtatPrintType.Pdf: {
                        this._pdfGraphics.DrawRectangles(brush.ToXSolidBrush(), this._pHelper.PdfConvert(rects));
                        break;
                    }

                case EtatPrintType.NonDefini: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

                default: {
                        throw new InvalidOperationException(BaseEtat_EtatPrintType_InvalidOperationException.ToFormatInvariant(this.PrintType, MethodBase.GetCurrentMethod()));
                    }

            }
        }
        #endregion

        #region DrawCurvedRectangle

        /// <summary>
        ///     Draw a rectangle with rounded corner.
        /// </summary>
        /// <param name="pen"> Pen used to draw the rectangle </param>
        /// <param name="rect"> Rectangle to be drawned </param>
        /// <param name="curveSize"> The curvature size of the rectangle angle draw </param>
        protected void DrawCurvedRectangle(Pen pen, RectangleF rect, int curveSize) {
            // Four quarter arcs of diameter curveSize, one per corner: 180 to 270 degrees
            // top-left, 270 to 360 top-right, 0 to 90 bottom-right and 90 to 180 bottom-left.
            this.DrawArc(pen, new RectangleF(rect.X, rect.Y, curveSize, curveSize), 180, 90);
            this.DrawArc(pen, new RectangleF(rect.X + rect.Width - curveSize, rect.Y, curveSize, curveSize), 270, 90);
            this.DrawArc(pen, new RectangleF(rect.X + rect.Width - curveSize, rect.Y + rect.Height - curveSize, curveSize, curveSize), 0, 90);
            this.DrawArc(pen, new RectangleF(rect.X, rect.Y + rect.Height - curveSize, curveSize, curveSize), 90, 90);

            // Integer division: a curveSize of 15 gives 7, so each straight edge starts 7 units in
            // from its corner.
            var halfRounding = curveSize / 2;

            // Example: with rect (0, 0, 200, 100) and curveSize 15 the top edge runs from X 7 to X
            // 193 at Y 0; the other three edges follow the same rule.
            this.DrawLine(pen, rect.X + halfRounding, rect.Y, rect.X + rect.Width - halfRounding, rect.Y);
            this.DrawLine(pen, rect.X + rect.Width, rect.Y + halfRounding, rect.X + rect.Width, rect.Y + rect.Height - halfRounding);
            this.DrawLine(pen, rect.X + halfRounding, rect.Y + rect.Height, rect.X + rect.Width - halfRounding, rect.Y + rect.Height);
            this.DrawLine(pen, rect.X, rect.Y + halfRounding, rect.X, rect.Y + rect.Height - halfRounding);

        }

        #endregion

        #endregion

        #endregion


        #region Nested Classes

        /// <summary>
        /// Holds the origin and resolution of the current page and turns report coordinates into
        /// GDI page coordinates by adding the origin, or into PDF coordinates by adding the origin
        /// and then scaling with the resolution.
        /// </summary>
        private sealed class PlacingHelper {
            public PlacingHelper(Point origin, float dpiResolution) {
                this.Origin = origin;
                this.DpiResolution = dpiResolution;
            }

            /// <summary>
            /// Zero in GDI mode and the margin corner in PDF mode; every conversion adds it.
            /// </summary>
            public Point Origin { get; private set; }
            /// <summary>
            /// Units per inch of report coordinates; 100 in PDF mode, DpiX in GDI mode where it is
            /// only stored.
            /// </summary>
            public float DpiResolution { get; private set; }
            
            #region System.Drawing to PdfSharp (GDI to PDF) 

            /// <summary>
            /// Example: origin (100, 100) turns (50, 30) into (150, 130).
            /// </summary>
            public Point GdiConvert(Point pt) {
                return new Point(pt.X + this.Origin.X, pt.Y + this.Origin.Y);
            }

            public PointF GdiConvert(PointF pt) {
                return new PointF(pt.X + this.Origin.X, pt.Y + this.Origin.Y);
            }

            /// <summary>
            /// Translates the given path object itself by the origin and returns that same instance
            /// rather than a copy.
            /// </summary>
            public GraphicsPath GdiConvert(GraphicsPath pa) {
                using (Matrix mx = new Matrix()) {
                    mx.Translate(this.Origin.X, this.Origin.Y);
                    // The matrix lives only for this transform; the path keeps the translated
                    // coordinates.
                    pa.Transform(mx);
                }

                return pa;
            }

            /// <summary>
            /// Only the location moves; the size stays in report units.
            /// </summary>
            public Rectangle GdiConvert(Rectangle rect) {
                return new Rectangle(this.GdiConvert(rect.Location), rect.Size);
            }

            public RectangleF GdiConvert(RectangleF rect) {
                return new RectangleF(this.GdiConvert(rect.Location), rect.Size);
            }

            /// <summary>
            /// Builds a new array of translated points in the same order; an empty array gives an
            /// empty array.
            /// </summary>
            public Point[] GdiConvert(Point[] points) {
                List<Point> lst = new List<Point>();

                for (int i = 0, loopTo = points.Length - 1; i <= loopTo; i++) {
                    lst.Add(this.GdiConvert(points[i]));
                }
                return lst.ToArray();
            }

            public PointF[] GdiConvert(PointF[] points) {
                List<PointF> lst = new List<PointF>();

                for (int i = 0, loopTo = points.Length - 1; i <= loopTo; i++) {
                    lst.Add(this.GdiConvert(points[i]));
                }
                return lst.ToArray();
            }

            public Rectangle[] GdiConvert(Rectangle[] rects) {
                List<Rectangle> lst = new List<Rectangle>();

                for (int i = 0, loopTo = rects.Length - 1; i <= loopTo; i++) {
                    lst.Add(this.GdiConvert(rects[i]));
                }

                return lst.ToArray();
            }

            public RectangleF[] GdiConvert(RectangleF[] rects) {
                List<RectangleF> lst = new List<RectangleF>();

                for (int i = 0, loopTo = rects.Length - 1; i <= loopTo; i++) {
                    lst.Add(this.GdiConvert(rects[i]));
                }

                return lst.ToArray();
            }
            /// <summary>
            /// PDF conversion first applies the same origin shift as GDI, then scales the result
            /// with DpiResolution.
            /// </summary>
            public XPoint PdfConvert(Point pt) {
                Point pointExt = this.GdiConvert(pt);
                return pointExt.ToXPoint(this.DpiResolution);
            }

            public XPoint PdfConvert(PointF pt) {
                PointF pointExt = this.GdiConvert(pt);
                return pointExt.ToXPoint(this.DpiResolution);
            }

            /// <summary>
            /// Rebuilds the path for PDFsharp from its points joined by straight lines, copying its
            /// fill mode.
            /// </summary>
            public XGraphicsPath PdfConvert(GraphicsPath pa) {
                var pdfConvert = new XGraphicsPath {
                    FillMode = pa.FillMode.ToXFillMode()
                };
                // PathPoints are converted one by one, origin shift included, before the lines are
                // added.
                pdfConvert.AddLines(this.PdfConvert(pa.PathPoints));
                return pdfConvert;
            }

            /// <summary>
            /// The location is shifted by the origin and scaled, while the size is only scaled,
            /// since a size has no position.
            /// </summary>
            public XRect PdfConvert(Rectangle rect) {
                Point pointExt = this.GdiConvert(rect.Location);
                return new XRect(pointExt.ToXPoint(this.DpiResolution), rect.Size.ToXSize(this.DpiResolution));
            }

            public XRect PdfConvert(RectangleF rect) {
                PointF pointExt = this.GdiConvert(rect.Location);
                return new XRect(pointExt.ToXPoint(this.DpiResolution), rect.Size.ToXSize(this.DpiResolution));
            }

            /// <summary>
            /// Converts each point through the single-point form, so every element gets the same
            /// shift and scale.
            /// </summary>
            public XPoint[] PdfConvert(Point[] points) {
                List<XPoint> lst = new List<XPoint>();

                for (int i = 0, loopTo = points.Length - 1; i <= loopTo; i++) {
                    lst.Add(this.PdfConvert(points[i]));
                }
                return lst.ToArray();
            }

            public XPoint[] PdfConvert(PointF[] points) {
                List<XPoint> lst = new List<XPoint>();

                for (int i = 0, loopTo = points.Length - 1; i <= loopTo; i++) {
                    lst.Add(this.PdfConvert(points[i]));
                }
                return lst.ToArray();
            }

            public XRect[] PdfConvert(Rectangle[] rects) {
                List<XRect> lst = new List<XRect>();

                for (int i = 0, loopTo = rects.Length - 1; i <= loopTo; i++) {
                    lst.Add(this.PdfConvert(rects[i]));
                }
                return lst.ToArray();
            }

            public XRect[] PdfConvert(RectangleF[] rects) {
                List<XRect> lst = new List<XRect>();

                for (int i = 0, loopTo = rects.Length - 1; i <= loopTo; i++) {
                    lst.Add(this.PdfConvert(rects[i]));
                }

                return lst.ToArray();
            }

            #endregion
        }

        #endregion
    }
}
