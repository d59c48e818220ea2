using System;
using System.Windows.Media;
using GallaTor.Extensions;
using GallaTor.UI.Wpf.Core;

namespace GallaTor.UI.Wpf.ViewModel
{
    public sealed class WpfStatusSetInfoEventArgs : EventArgs
    {
        /// <summary>
        ///     Initialise une nouvelle instance de type <see cref="WpfStatusSetInfoEventArgs" />
        /// </summary>
        /// <param name="iconIndex">Index de l'icône permettant de l'extraire à partir de <see cref="Icons" /></param>
        /// <param name="sMessage">Texte à afficher</param>
        public WpfStatusSetInfoEventArgs(IconsEnum iconIndex, string sMessage, params object[] args)
        {
            IconIndex = iconIndex;
            Image = null;
            // The message is formatted with invariant culture and then trimmed; a null sMessage
            // fails in the extension before Trim.
            Message  = sMessage.ToFormatInvariant(args).Trim();
            DoEvents = true;
        }

        /// <summary>
        ///     Initialise une nouvelle instance de type <see cref="WpfStatusSetInfoEventArgs" />
        /// </summary>
        /// <param name="iconIndex">Index de l'icône permettant de l'extraire à partir de <see cref="Icons" /></param>
        /// <param name="sMessage">Texte à afficher</param>
        /// <param name="bDoEvents">Faire les doEvents après avoir initialiser le message</param>
        public WpfStatusSetInfoEventArgs(IconsEnum iconIndex, string sMessage, bool bDoEvents, params object[] args)
        {
            IconIndex = iconIndex;
            Image = null;
            Message  = sMessage.ToFormatInvariant(args).Trim();
            DoEvents = bDoEvents;
        }

        /// <summary>
        ///     Initialise une nouvelle instance de type <see cref="WpfStatusSetInfoEventArgs" />
        /// </summary>
        public WpfStatusSetInfoEventArgs(ImageSource image, string sMessage, params object[] args)
        {
            // Image constructors mark the icon as NonDefini, which is what WindowViewModel tests
            // to use Image instead of the icon table.
            IconIndex = IconsEnum.NonDefini;
            Image = image;
            Message  = sMessage.ToFormatInvariant(args).Trim();
            DoEvents = true;
        }

        /// <summary>
        ///     Initialise une nouvelle instance de type <see cref="WpfStatusSetInfoEventArgs" />
        /// </summary>
        public WpfStatusSetInfoEventArgs(ImageSource image, string sMessage, bool bDoEvents, params object[] args)
        {
            IconIndex = IconsEnum.NonDefini;
            Image = image;
            Message  = sMessage.ToFormatInvariant(args).Trim();
            DoEvents = bDoEvents;
        }

        public IconsEnum IconIndex { get; }
        public ImageSource Image { get; }
        public string Message { get; }
        /// <summary>
        /// Carries the request to let the interface refresh after the message is shown; WindowViewModel
        /// passes it on to its window as a DoEvents request.
        /// </summary>
        public bool DoEvents { get; }
    }
}
