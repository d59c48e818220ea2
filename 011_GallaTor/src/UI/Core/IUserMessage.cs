namespace GallaTor.UI.Core
{
    /// <summary>
    /// Implémenter cette interface pour rediriger les demandes de messages à l'utilisateur
    /// </summary>
    public interface IUserMessage
    {
        /// <summary>
        /// Présenter un message à l'utilisateur
        /// </summary>
        /// <param name="eTypeMessage">Type de message à afficher Information, Erreur ou Question</param>
        /// <param name="sTitre">Titre du message</param>
        /// <param name="sMessage">Message présenté à l'utilisateur</param>
        /// <param name="args">Pour retourner des paramètres</param>
        /// <returns></returns>
        UserMessageResponse PromptUser(UserMessageType eTypeMessage, string sTitre,
            string sMessage, params object[] args);
    }
}
