namespace GallaTor.UI.Core
{
    /// <summary>
    /// Reporting des messages au standard (log transactionnel)
    /// </summary>
    public sealed class LogPromptUser : BasePromptUser
    {
        /// <summary>
        /// Ctor pour la création d'un flux de reporting des messages
        /// </summary>
        public LogPromptUser()
        {

        }
    }
}
