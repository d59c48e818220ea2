using System;
using System.Diagnostics;
using GallaTor.Extensions;

namespace GallaTor.UI.Core
{
	/// <summary>
	/// Classe qui permet l'application d'afficher des messages à l'utilisateur.
	/// </summary>
	public sealed class UserMessage
	{
		/// <summary>
		/// Each message type keeps its own handler, so information, questions and errors can go to
		/// different outputs.
		/// </summary>
		private static BaseUserMessage _messageInfo;
		private static BaseUserMessage _messageWarning;
		private static BaseUserMessage _messageQuestion;
		private static BaseUserMessage _messageCritical;
		private static BaseUserMessage _messageException;

		// cette classe n'a pas de constructeur public
		private UserMessage()
		{ 
		}

		/// <summary>
		/// Initialise les objets qui affichent chaque type de message.
		/// </summary>
		/// <param name="msgInfo">Affichage des messages d'information</param>
		/// <param name="msgWarning">Affichage des messages d'avertissement</param>
		/// <param name="msgQuestion">Affichage des questions</param>
		/// <param name="msgCritical">Affichage des messages critiques</param>
		/// <param name="msgException">Affichage des exceptions</param>
		public static void Initialize(BaseUserMessage msgInfo,
			BaseUserMessage msgWarning, BaseUserMessage msgQuestion,
			BaseUserMessage msgCritical, BaseUserMessage msgException)
		{
			// Null is accepted for any of these. A null handler is replaced by a log file handler
			// the first time that type is used.
			_messageInfo = msgInfo;
			_messageWarning = msgWarning;
			_messageQuestion = msgQuestion;
			_messageCritical = msgCritical;
			_messageException = msgException;
		}

		/// <summary>
		/// Envoi un message d'information a l'utilisateur.
		/// </summary>
		/// <param name="sTitre">Le titre du message.</param>
		/// <param name="sMessage">Le message; text.</param>
		/// <param name="args">Paramètres optionnels à joindre au message texte.</param>
		public static void MessageInformation(string sTitre, string sMessage, params object[] args)
		{
			// si l'object des messages n'est pas initialisé
			// on l'initialise de facon sommaire en route les messages au fichier log
			if (_messageInfo == null)
			{
				_messageInfo = new LogFileUserMessage();
			}

			// affiche le message
			_messageInfo.MessageInformation(sTitre, sMessage, args);
		}

		/// <summary>
		/// Envoi un message d'avertissement a l'utilisateur.
		/// </summary>
		/// <param name="sTitre">Le title.</param>
		/// <param name="sMessage">Le message; Text.</param>
		/// <param name="args">Paramètres optionnels à joindre au message texte.</param>
		public static void MessageWarning(string sTitre, string sMessage, params object[] args)
		{
			// si l'object des messages n'est pas initialisé
			// on l'initialise de facon sommaire en route les messages au fichier log
			if (_messageWarning == null)
			{
				_messageWarning = new LogFileUserMessage();
			}

			// affiche le message
			_messageWarning.MessageWarning(sTitre, sMessage, new StackTrace(1, true), args);
		}

		/// <summary>
		/// Envoi un message critical a l'utilisateur.
		/// </summary>
		/// <param name="sTitre">Title</param>
		/// <param name="sMessage">Message; Text</param>
		/// <param name="args">Paramètres optionnels à joindre au message texte.</param>
		public static void MessageCritical(string sTitre, string sMessage, params object[] args)
		{
			// si l'object des messages n'est pas initialisé
			// on l'initialise de facon sommaire en route les messages au fichier log
			if (_messageCritical == null)
			{
				_messageCritical = new LogFileUserMessage();
			}

			// affiche le message
			_messageCritical.MessageCritical(sTitre, sMessage, new StackTrace(1, true), args);
		}

		/// <summary>
		/// Envoi un message de type question a l'utilisateur.
		/// </summary>
		/// <param name="questionType">Type de question.</param>
		/// <param name="sTitre">Title</param>
		/// <param name="sMessage">Message; Text</param>
		/// <param name="args">Paramètres optionnels à joindre au message texte.</param>
		/// <returns>Retourne la reponse de l`utilisateur.</returns>
		public static UserMessageResponse MessageQuestion(MessageQuestionType questionType, string sTitre, string sMessage, params object[] args)
		{
			// si l'object des messages n'est pas initialisé
			// on l'initialise de facon sommaire en route les messages au fichier log
			if (_messageQuestion == null)
			{
				_messageQuestion = new LogFileUserMessage();
			}

			// affiche le message et retourne la reponse du message
			return _messageQuestion.MessageQuestion(questionType, sTitre, sMessage, args);
		}

		/// <summary>
		/// Envoi le message d'une exception à l'utilisateur.
		/// </summary>
		/// <param name="ex">exception qui contient le message.</param>
		public static void MessageException(Exception ex)
		{
			// si l'object des messages n'est pas initialisé
			// on l'initialise de facon sommaire en route les messages au fichier log
			if (_messageException == null)
			{
				_messageException = new LogFileUserMessage();
			}

			// affiche le message
			_messageException.MessageException(ex);
		}
	}
}
