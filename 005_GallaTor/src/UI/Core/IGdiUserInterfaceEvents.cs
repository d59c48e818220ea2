namespace GallaTor.UI.Core
{
    using System;

    /// <summary>
    /// Événements d'une user interface, avec l'aperçu avant impression GDI
    /// </summary>
    public interface IGdiUserInterfaceEvents : IUserInterfaceEvents
    {
        /// <summary>
        /// Event d'appel de l'interface pour afficher l'aperçu avant impression d'un document
        /// </summary>
        event EventHandler<GdiPrintPreviewEventArgs> UIGdiPrintPreviewUI;
    }
}
