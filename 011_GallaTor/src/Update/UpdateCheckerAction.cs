namespace GallaTor.Update
{
    /// <summary>
    /// Action quand une update est disponible
    /// </summary>
    public enum UpdateCheckerAction
    {
        /// <summary>
        /// Pour repèrer une erreur dans le code
        /// </summary>
        NonDefini,
        /// <summary>
        /// Continuer sans bouger, ça ira mieux la prochaine fois
        /// </summary>
        NoAction,
        /// <summary>
        /// Fermeture du programme principal pour permettre le téléchargement
        /// de la nouvelle version et son installation
        /// </summary>
        ExitMainApp
    }
}
