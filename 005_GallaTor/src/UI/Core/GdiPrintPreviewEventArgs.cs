/*
 * Carries a PrintDocument to a print-preview handler, with a Handled flag that starts false.
 */
namespace GallaTor.UI.Core
{
    using System;
    using System.Drawing.Printing;

    public sealed class GdiPrintPreviewEventArgs : EventArgs
    {
        public GdiPrintPreviewEventArgs(PrintDocument document)
        {
            Document = document;
        }

        public Boolean Handled { get; set; } = false;

        public PrintDocument Document { get; private set; }
    }
}
