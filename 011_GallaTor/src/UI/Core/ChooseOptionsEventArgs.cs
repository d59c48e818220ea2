using System;
using System.Diagnostics.CodeAnalysis;

namespace GallaTor.UI.Core
{
    /// <summary>
    /// L'evenement quand le modèle a besoin de choisir parmis des options.
    /// </summary>
    public sealed class ChooseOptionsEventArgs : EventArgs, IUserCheckOptions
    {
        /// <summary>
        /// Initialize a new instance of the <see cref="ChooseOptionsEventArgs"/> class.
        /// </summary>
        /// <param name="titre">Titre</param>
        /// <param name="message">Message à afficher avant les éléments</param>
        /// <param name="elements">Liste des éléments à choisir</param>
        public ChooseOptionsEventArgs(string titre, string message, UserCheckElementCollection elements)
        {
            // The arguments are stored as given; null elements are accepted here.
            Elements = elements;
            Titre = titre;
            Message = message;
        }

        /// <summary>
        /// Détermine si la réponse a été envoyée au modèle.
        /// </summary>
        public bool Handled { get; private set; }

        /// <summary>
        /// Titre (ou nom) de la fenêtre de dialogue à afficher (optionnel)
        /// </summary>
        public string Titre { get; private set; }

        /// <summary>
        /// Message à afficher à l'utilisateur avant d'afficher les options (optionnel)
        /// </summary>
        public string Message { get; private set; }

        /// <summary>
        /// Liste d'options (boolean + string)
        /// </summary>
        public UserCheckElementCollection Elements { get; private set; }

        /// <summary>
        /// L'utilisateur veut annuler l'opération
        /// </summary>
        /// <remarks>En WinForms, la fenêtre de dialogue va mettre <c>DialogResult</c> à <c>Cancel</c>.</remarks>
        public bool Cancel { get; private set; }

        /// <summary>
        /// Envoi la réponse de l'utilisateur à la source de validation.
        /// </summary>
        /// <param name="rep"></param>
        public void SetReponse([SuppressMessage("Microsoft.Design", "CA1062:Validate arguments of public methods", MessageId = "0", Justification = "Est vérifié")]IUserCheckOptions rep)
        {
            // A null answer leaves Handled false, so the model sees that no choice was made.
            if (rep is null)
                return;

            // Replaces the list with the responder's, and does not merge it into the existing one.
            Elements = rep.Elements;
            Cancel = rep.Cancel;
            Handled = true;
        }
    }
}
