using System;
using System.Diagnostics;
using GallaTor.Extensions;
using Microsoft.Extensions.Logging;

namespace GallaTor.UI.Core
{
    /// <summary>
    /// Evènement de prompt a l'utilisateur
    /// </summary>
    public sealed class UserMessageEventArgs : EventArgs
    {
        #region --- variable locales --

        /// <summary>
        /// Message standard a envoyé
        /// </summary>
        private readonly string _message;

        /// <summary>
        /// Flux d'execution 
        /// </summary>
        private readonly StackTrace? _stack;

        /// <summary>
        /// Parametres du message
        /// </summary>
        private readonly object[] _args;

        #endregion

        #region --- constructeurs -

        /// <summary>
        /// Ctor pour la création d'un cas de messages tres basique
        /// </summary>
        /// <param name="msgType">Type du message a envoyé</param>
        /// <param name="titre">Titre du message</param>
        /// <param name="message">Message a envoyé</param>
        /// <param name="stack">Stack d'execution</param>
        /// <param name="args">Parametres du message</param>
        public UserMessageEventArgs(UserMessageType msgType, string? titre, string message, StackTrace? stack, params object[] args) : this(null, msgType, titre, message, stack, args)
        {

        }


        /// <summary>
        /// Ctor pour la création d'un cas de messages tres basique
        /// </summary>
        /// <param name="logger">Log</param>
        /// <param name="msgType">Type du message a envoyé</param>
        /// <param name="titre">Titre du message</param>
        /// <param name="message">Message a envoyé</param>
        /// <param name="stack">Stack d'execution</param>
        /// <param name="args">Parametres du message</param>
        public UserMessageEventArgs(ILogger? logger, UserMessageType msgType, string? titre, string message, StackTrace? stack, params object[] args)
        {
            // Questions must use the constructors that take a MessageQuestionType. This one throws
            // for the Question type, so a question can never be built without its question type.
            if (msgType == UserMessageType.Question)
            {
                throw new InvalidOperationException(CB_UI_Core.UserMessageEventArgs_CtorException);
            }

            this.Logger = logger;
            this.TypeMessage = msgType;
            this.Titre = titre;
            this._message = message;
            this._stack = stack;
            // Reponse starts at None and is changed only by the code that handles the message.
            this.Reponse = UserMessageResponse.None;
            // DetailException is an empty string, not null, so display code can use it without a
            // null check.
            this.DetailException = string.Empty;
            this._args = args;
            // Non-question messages default to Ok as their question type.
            this.QuestionType = MessageQuestionType.Ok;
        }

        /// <summary>
        /// Ctor pour la création d'un cas de messages tres basique
        /// </summary>
        /// <param name="questionType">Type de question</param>
        /// <param name="titre">Titre du message</param>
        /// <param name="message">Message a envoyé</param>
        /// <param name="args">Parametres du message</param>
        public UserMessageEventArgs(MessageQuestionType questionType, string? titre, string message, params object[] args) : this(null, questionType, titre, message, args)
        {

        }

        /// <summary>
        /// Ctor pour la création d'un cas de messages tres basique
        /// </summary>
        /// <param name="logger">Log</param>
        /// <param name="questionType">Type de question</param>
        /// <param name="titre">Titre du message</param>
        /// <param name="message">Message a envoyé</param>
        /// <param name="args">Parametres du message</param>
        public UserMessageEventArgs(ILogger? logger, MessageQuestionType questionType, string? titre, string message, params object[] args)
        {
            this.Logger = logger;
            // The type is forced to Question here, whatever the caller's intent.
            this.TypeMessage = UserMessageType.Question;
            this.Titre = titre;
            this._message = message;
            // Questions never carry a stack trace, so HasStack is false for them.
            this._stack = null;
            this.Reponse = UserMessageResponse.None;
            this.DetailException = string.Empty;
            this._args = args;
            this.QuestionType = questionType;
        }

        /// <summary>
        /// Ctor pour la création d'un cas de messages d'exceptions.
        /// </summary>
        /// <param name="msgType">Type du message a envoyé (Information, attention, question)</param>
        /// <param name="questionType">Type de question</param>
        /// <param name="titre">Titre du message</param>
        /// <param name="message">Message a envoyé</param>
        /// <param name="stack">Stack d'execution</param>
        /// <param name="detailException">Details de l'exception</param>
        /// <param name="args">Parametres du message</param>
        public UserMessageEventArgs(UserMessageType msgType, MessageQuestionType questionType, string? titre, string message, StackTrace? stack, string detailException, params object[] args) : this(null, msgType, questionType, titre, message, stack, detailException, args)
        {

        }

        /// <summary>
        /// Ctor pour la création d'un cas de messages d'exceptions.
        /// </summary>
        /// <param name="logger">Log</param>
        /// <param name="msgType">Type du message a envoyé (Information, attention, question)</param>
        /// <param name="questionType">Type de question</param>
        /// <param name="titre">Titre du message</param>
        /// <param name="message">Message a envoyé</param>
        /// <param name="stack">Stack d'execution</param>
        /// <param name="detailException">Details de l'exception</param>
        /// <param name="args">Parametres du message</param>
        public UserMessageEventArgs(ILogger? logger, UserMessageType msgType, MessageQuestionType questionType, string? titre, string message, StackTrace? stack, string detailException, params object[] args)
        {
            // This overload accepts any combination of message type and question type, including
            // Question, with no check.
            this.Logger = logger;
            this.TypeMessage = msgType;
            this.Titre = titre;
            this._message = message;
            this._stack = stack;
            this.Reponse = UserMessageResponse.None;
            // detailException is stored as given.
            this.DetailException = detailException;
            this._args = args;
            this.QuestionType = questionType;
        }

        #endregion

        #region --- properties --


        /// <summary>
        /// Obtient le type du message
        /// </summary>
        public UserMessageType TypeMessage { get; private set; }

        /// <summary>
        /// Obtient le type de question (utile pour une question)
        /// </summary>
        public MessageQuestionType QuestionType { get; private set; }

        /// <summary>
        /// Obtient le titre du message
        /// </summary>
        public string? Titre { get; private set; }

        /// <summary>
        /// Obtient le texte du message
        /// </summary>
        public string Message
        {
            get
            {
                // The text is formatted with _args on every read, so repeated reads cost a new
                // formatting each time.
                return this._message.ToFormat(this._args);
            }
        }

        /// <summary>
        /// Obtient la pile d'execution du programme
        /// </summary>
        public string Stack
        {
            get
            {
                if (this._stack == null)
                {
                    // When no stack was captured, an empty string is returned, so the property is
                    // never null. Use HasStack to tell the two cases apart.
                    return string.Empty;
                }

                // The trace is converted to text on every read.
                return this._stack.ToString();
            }
        }

        /// <summary>
        /// Obtient la valeur indiquant si la pile d'execution du programme existe
        /// </summary>
        public bool HasStack
        {
            get
            {
                // This is true only when a StackTrace object was passed in. Information messages
                // and questions from PromptUser never have one.
                return this._stack != null;
            }
        }

        /// <summary>
        /// Obtient ou défini la réponse de l'utilisateur
        /// </summary>
        public UserMessageResponse Reponse { get; set; }

        /// <summary>
        /// Obtient le détail de l'exception (affichage)
        /// </summary>
        public string DetailException { get; private set; }

        /// <summary>
        /// Obtient le logger a utiliser
        /// </summary>
        internal ILogger? Logger { get; private set; }
        #endregion
    }
}
