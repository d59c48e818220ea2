namespace GallaTor.UI.Core
{
    /// <summary>
    /// Utiliser cette interface pour permettre à l'utilisateur
    /// de changer d'imprimante pour un document
    /// </summary>
    public interface IUserChoosePrinter
    {
        /// <summary>
        /// Retourne le nom de l'imprimante par défaut ou le nom de l'imprimante utilisée
        /// lors du dernier appel de la méthode RequestAlternatePrinter
        /// </summary>
        string OldPrinter { get; }

        /// <summary>
        /// Retourne le nom de l'imprimante sélectionnée par l'utilisateur
        /// </summary>
        string NewPrinter { get; }

        /// <summary>
        /// A vrai si l'utilisateur a cliqué sur Annuler l'impression
        /// </summary>
        bool CancelPrint { get; }
    }
}
