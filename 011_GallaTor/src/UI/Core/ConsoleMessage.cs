/*
 * Writes user messages to the console. Information, warning, critical and exception messages print
 * the title, the text and a 50-character separator. Questions print the same, then a prompt that
 * depends on the question type. They then keep reading numbered input until the number is valid
 * for that type, and store it as the response. Afterwards the event goes to the base
 * implementation, whose log writer is supplied only when the constructor flag was set. Unknown
 * message or question types throw ArgumentException.
 */
using System;
using GallaTor.Common;
using GallaTor.Extensions;

namespace GallaTor.UI.Core
{
	/// <summary>
	/// Affiche les messages dans la console
	/// </summary>
	public sealed class ConsoleMessage : BaseUserMessage
	{
		private readonly bool _logMessage;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="logMessage">Indique si les messages sont aussi écrits dans le fichier log</param>
		public ConsoleMessage(bool logMessage)
		{
			this._logMessage = logMessage;
		}

		/// <summary>
		/// Retourne la méthode en écriture dans le fichier log
		/// </summary>
		protected override BaseLogWriter InnerLogWriter
		{
			get
			{
				// With logging off, null is returned as the writer.
				if (this._logMessage)
				{
					return MessageLogger.LogWriter;
				}
				return null;
			}
		}

		/// <summary>
		/// Affiche le message dans la console
		/// </summary>
		/// <param name="e">Données du message</param>
		protected override void OnMessage(UserMessageEventArgs e)
		{
			if (e == null)
			{
				throw new ArgumentNullException("e");
			}

			switch (e.TypeMessage)
			{
				case (UserMessageType.Information):
				case (UserMessageType.Warning):
				case (UserMessageType.Critical):
				case (UserMessageType.Exception):
					Console.WriteLine(CB_UI_Core.ConsoleMessage_OnMessage_Titel, e.Titre);
					Console.WriteLine(e.Message);
					Console.WriteLine(new string('=', 50));
					break;

				case (UserMessageType.Question):
					Console.WriteLine(CB_UI_Core.ConsoleMessage_OnMessage_Titel, e.Titre);
					Console.WriteLine(e.Message);
					Console.WriteLine(new string('=', 50));

					string strChoix;
					int iChoix;
					bool bRepondu = false;
					// The loop ends only once a valid number has been stored in e.Reponse. Every
					// pass reprints the prompt.
					while (!bRepondu)
					{
						switch (e.QuestionType)
						{
							case (MessageQuestionType.Ok):
								Console.WriteLine(CB_UI_Core.ConsoleMessage_OnMessage_Question_Ok);
								break;

							case (MessageQuestionType.OkCancel):
								Console.WriteLine(CB_UI_Core.ConsoleMessage_OnMessage_Question_OkCancel);
								break;

							case (MessageQuestionType.AbortRetryIgnore):
								Console.WriteLine(CB_UI_Core.ConsoleMessage_OnMessage_Question_AbortRetryIgnore);
								break;

							case (MessageQuestionType.YesNoCancel):
								Console.WriteLine(CB_UI_Core.ConsoleMessage_OnMessage_Question_YesNoCancel);
								break;

							case (MessageQuestionType.YesNo):
								Console.WriteLine(CB_UI_Core.ConsoleMessage_OnMessage_Question_YesNo);
								break;

							case (MessageQuestionType.RetryCancel):
								Console.WriteLine(CB_UI_Core.ConsoleMessage_OnMessage_Question_RetryCancel);
								break;

							// An unknown question type throws here, before any input is read.
							default:
								throw new ArgumentException(CB_UI_Core.ConsoleMessage_OnMessage_Question_ArgumentException
									.ToFormatInvariant(e.QuestionType));

						}

						strChoix = Console.ReadLine();
						// Input that is not an integer fails TryParse and restarts the loop
						// without touching the response.
						if (!int.TryParse(strChoix, out iChoix))
						{
							continue;
						}

						switch (e.QuestionType)
						{
							case (MessageQuestionType.Ok):
								// Ok accepts only 1, and sets UserMessageResponse.Ok by name
								// rather than by cast.
								if (iChoix == 1)
								{
									e.Reponse = UserMessageResponse.Ok;
									bRepondu = true;
								}
								break;

							case (MessageQuestionType.OkCancel):
								// The non-short-circuit | evaluates both comparisons but gives the
								// same result as ||.
								if (iChoix == 1 | iChoix == 2)
								{
									// The typed number is cast straight to UserMessageResponse, so
									// the accepted numbers must match the enum's underlying
									// values. For example, with RetryCancel, typing 3 is rejected
									// and the prompt repeats, while 4 or 2 is stored as cast.
									e.Reponse = (UserMessageResponse)iChoix;
									bRepondu = true;
								}
								break;

							case (MessageQuestionType.AbortRetryIgnore):
								if (iChoix == 3 | iChoix == 4 | iChoix == 5)
								{
									e.Reponse = (UserMessageResponse)iChoix;
									bRepondu = true;
								}
								break;

							case (MessageQuestionType.YesNoCancel):
								if (iChoix == 6 | iChoix == 7 | iChoix == 2)
								{
									e.Reponse = (UserMessageResponse)iChoix;
									bRepondu = true;
								}
								break;

							case (MessageQuestionType.YesNo):
								if (iChoix == 6 | iChoix == 7)
								{
									e.Reponse = (UserMessageResponse)iChoix;
									bRepondu = true;
								}
								break;

							case (MessageQuestionType.RetryCancel):
								if (iChoix == 4 | iChoix == 2)
								{
									e.Reponse = (UserMessageResponse)iChoix;
									bRepondu = true;
								}
								break;
							default:
								throw new ArgumentException(CB_UI_Core.ConsoleMessage_OnMessage_Question_ArgumentException
									.ToFormatInvariant(e.QuestionType));
						}
					}
					break;

				default:
					throw new ArgumentException(CB_UI_Core.ConsoleMessage_OnMessage_TypeMessage_ArgumentException.ToFormatInvariant(e.TypeMessage));
			}
			
			// Runs only after console output and, for questions, after Reponse has been set.
			base.OnMessage(e);
		}
	}
}
