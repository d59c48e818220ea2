using System;
using System.Diagnostics;
using Microsoft.Extensions.Logging;

namespace GallaTor.UI.Core
{
    /// <summary>
    /// Objet pour avoir le reporting des messages en allant au plus simple.
    /// </summary>
    /// <remarks>
    /// Cette classe n'a pas besoin d'etre initialisé avant utilisation. Si l'initilisation n'a pas ete appelé, on nous défaut sut le LogPromptUser.
    /// </remarks>
    public sealed class PromptUser
    {
        #region --- variables locales --

        /// <summary>
        /// Reporting pour les messages d'information
        /// </summary>
        private static BasePromptUser? s_MessageInfo;

        /// <summary>
        /// Reporting pour les messages d'avertissement
        /// </summary>
        private static BasePromptUser? s_MessageWarning;

        /// <summary>
        /// Reporting pour les messages de question
        /// </summary>
        private static BasePromptUser? s_MessageQuestion;

        /// <summary>
        /// Reporting pour les messages critique 
        /// </summary>
        private static BasePromptUser? s_MessageCritical;

        /// <summary>
        /// Reporting pour les messages d'exception
        /// </summary>
        private static BasePromptUser? s_MessageException;

        #endregion

        #region --- constructeurs -

        /// <summary>
        /// Ctor privée
        /// </summary>
        private PromptUser()
        {
        }

        #endregion

        #region --- properties --

        /// <summary>
        /// Obtient l'indicateur de classe initialisé...
        /// </summary>
        public static bool IsSet { get; private set; }

        #endregion

        #region --- methodes statiques --

        /// <summary>
        /// Initialisation des messages de l'application
        /// </summary>
        public static void Initialize(BasePromptUser msgUser)
        {
            // All five message kinds share the same reporter instance here, so its state is common
            // to all of them.
            s_MessageInfo = msgUser;
            s_MessageWarning = msgUser;
            s_MessageQuestion = msgUser;
            s_MessageCritical = msgUser;
            s_MessageException = msgUser;
            // IsSet only records that an Initialize overload was called. The lazy defaults in the
            // Message methods never set it.
            IsSet = true;
        }

        /// <summary>
        /// Initialisation des messages de l'application
        /// </summary>
        public static void Initialize(BasePromptUser msgInfo, BasePromptUser msgWarning, BasePromptUser msgQuestion, BasePromptUser msgCritical, BasePromptUser msgException)
        {
            // Each message kind can go to a different reporter. For example, questions can go to
            // the console while exceptions go to a log.
            s_MessageInfo = msgInfo;
            s_MessageWarning = msgWarning;
            s_MessageQuestion = msgQuestion;
            s_MessageCritical = msgCritical;
            // The arguments are not checked. A null reporter is replaced by a LogPromptUser the
            // first time that kind of message is sent.
            s_MessageException = msgException;
            IsSet = true;
        }

        /// <summary>
        /// Création et gestion de message de type Information
        /// </summary>
        /// <param name="titre">Titre du message</param>
        /// <param name="message">Message a envoyé</param>
        /// <param name="args">Parametres du message</param>        
        public static void MessageInformation(string titre, string message, params object[] args)
        {
            // A null logger is passed on to the reporter, which receives it through the event
            // arguments.
            PromptUser.MessageInformation(null, titre, message, args);
        }

        /// <summary>
        /// Création et gestion de message de type Information
        /// </summary>
        /// <param name="logger">Log</param>        
        /// <param name="titre">Titre du message</param>
        /// <param name="message">Message a envoyé</param>
        /// <param name="args">Parametres du message</param>        
        public static void MessageInformation(ILogger? logger, string titre, string message, params object[] args)
        {
            // Without Initialize, a LogPromptUser is created on first use. It replaces only this
            // message kind; the others stay as they are.
            if (s_MessageInfo == null)
            {
                s_MessageInfo = new LogPromptUser();
            }

            // Information messages are sent without a stack trace, unlike warnings and critical
            // errors.
            s_MessageInfo.MessageInformation(logger, titre, message, args);
        }

        /// <summary>
        /// Création et gestion de message de type Warning
        /// </summary>
        /// <param name="titre">Titre du message</param>
        /// <param name="message">Message a envoyé</param>
        /// <param name="args">Parametres du message</param>        
        public static void MessageWarning(string titre, string message, params object[] args)
        {
            PromptUser.MessageWarning(null, titre, message, args);
        }

        /// <summary>
        /// Création et gestion de message de type Warning
        /// </summary>
        /// <param name="logger">Log</param>        
        /// <param name="titre">Titre du message</param>
        /// <param name="message">Message a envoyé</param>
        /// <param name="args">Parametres du message</param>        
        public static void MessageWarning(ILogger? logger, string titre, string message, params object[] args)
        {
            if (s_MessageWarning == null)
            {
                s_MessageWarning = new LogPromptUser();
            }

            // StackTrace(1, true) skips this method's own frame, so the trace starts at the
            // caller. It also asks for file and line information where symbols are available.
            s_MessageWarning.MessageWarning(logger, titre, message, new StackTrace(1, true), args);
        }

        /// <summary>
        /// Création et gestion de message de type Critical
        /// </summary>
        /// <param name="titre">Titre du message</param>
        /// <param name="message">Message a envoyé</param>
        /// <param name="args">Parametres du message</param>        
        public static void MessageCritical(string titre, string message, params object[] args)
        {
            PromptUser.MessageCritical(null, titre, message, args);
        }

        /// <summary>
        /// Création et gestion de message de type Critical
        /// </summary>
        /// <param name="logger">Log</param>        
        /// <param name="titre">Titre du message</param>
        /// <param name="message">Message a envoyé</param>
        /// <param name="args">Parametres du message</param>        
        public static void MessageCritical(ILogger? logger, string titre, string message, params object[] args)
        {
            if (s_MessageCritical == null)
            {
                s_MessageCritical = new LogPromptUser();
            }

            // Critical messages record the caller's stack in the same way as warnings.
            s_MessageCritical.MessageCritical(logger, titre, message, new StackTrace(1, true), args);
        }

        /// <summary>
        /// Création et gestion de message de type Question
        /// </summary>
        /// <param name="questionType">Type de question a posé</param>
        /// <param name="titre">Titre du message</param>
        /// <param name="message">Message a envoyé</param>
        /// <param name="args">Parametres du message</param>        
        public static UserMessageResponse MessageQuestion(MessageQuestionType questionType, string? titre, string message, params object[] args)
        {
            return PromptUser.MessageQuestion(null, questionType, titre, message, args);
        }

        /// <summary>
        /// Création et gestion de message de type Question
        /// </summary>
        /// <param name="logger">Log</param>        
        /// <param name="questionType">Type de question a posé</param>
        /// <param name="titre">Titre du message</param>
        /// <param name="message">Message a envoyé</param>
        /// <param name="args">Parametres du message</param>        
        public static UserMessageResponse MessageQuestion(ILogger? logger, MessageQuestionType questionType, string? titre, string message, params object[] args)
        {
            // The question reporter decides how the answer is obtained. The console reporter
            // blocks until a valid number is typed.
            if (s_MessageQuestion == null)
            {
                s_MessageQuestion = new LogPromptUser();
            }

            // The user's choice is returned as a UserMessageResponse.
            return s_MessageQuestion.MessageQuestion(logger, questionType, titre, message, args);
        }

        /// <summary>
        /// Création et gestion de message de type Exception
        /// </summary>
        /// <param name="ex">Exception a traité</param>
        public static void MessageException(Exception ex)
        {
            PromptUser.MessageException(null, ex);
        }

        /// <summary>
        /// Création et gestion de message de type Exception
        /// </summary>
        /// <param name="logger">Log</param>
        /// <param name="ex">Exception a traité</param>
        public static void MessageException(ILogger? logger, Exception ex)
        {
            if (s_MessageException == null)
            {
                s_MessageException = new LogPromptUser();
            }

            // Exceptions go to their own reporter, which may differ from the one used for critical
            // messages.
            s_MessageException.MessageException(logger, ex);
        }

        #endregion
    }
}
