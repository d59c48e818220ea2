namespace GallaTor.UI.Core
{
    /// <summary>
    /// Implementer cette interface pour proposer un choix à l'utilisateur
    /// </summary>
    public interface IUserCheckOptions
    {
        /// <summary>
        /// Doit retourner le message à afficher
        /// </summary>
        string Message { get; }

        /// <summary>
        /// Doit retourner le titre de la fenêtre
        /// </summary>
        string Titre { get; }

        /// <summary>
        /// Doit retourner la liste des éléments à afficher à coter des checkboxs
        /// </summary>
        UserCheckElementCollection Elements { get; }

        /// <summary>
        /// Est à vrai si l'utilisateur a cliqué sur annuler
        /// </summary>
        bool Cancel { get; }
    }
}
