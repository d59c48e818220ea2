/*
 * Writes prompt messages to the console and, for questions, asks again until a numeric answer
 * valid for the question type is typed. That answer is stored in the event's Reponse before the
 * event is passed to the base class. Information, warning, critical and exception messages share
 * one layout: formatted title, message text, then a separator line. An unknown message type or
 * question type throws ArgumentException.
 */
using System;
using GallaTor.Extensions;

namespace GallaTor.UI.Core
{
    /// <summary>
    /// Reporting des messages en console
    /// </summary>
    public sealed class ConsolePromptUser : BasePromptUser
    {
        /// <summary>
        /// Ctor pour la création d'un flux de reporting des messages
        /// </summary>
        public ConsolePromptUser()
        {

        }

        /// <summary>
        /// Gestion des événements
        /// </summary>
        /// <param name="e">Parametres de l'event</param>
        protected override void OnMessage(UserMessageEventArgs e)
        {
            if (e == null)
            {
                // The switch below reads TypeMessage and QuestionType, so a null event is rejected
                // before any console output.
                throw new ArgumentNullException(nameof(e));
            }

            switch (e.TypeMessage)
            {
                case UserMessageType.Information:
                case UserMessageType.Warning:
                case UserMessageType.Critical:
                case UserMessageType.Exception:
                    // The resource string is used as a composite format with Titre as its
                    // argument, so the title is placed wherever the resource puts its placeholder.
                    Console.WriteLine(CB_UI_Core.ConsolePromptUser_OnMessage_Titel, e.Titre);
                    Console.WriteLine(e.Message);
                    // The 50-character '=' line marks the end of the message block, before any
                    // answer prompt.
                    Console.WriteLine(new string('=', 50));
                    break;

                case UserMessageType.Question:
                    Console.WriteLine(CB_UI_Core.ConsolePromptUser_OnMessage_Titel, e.Titre);
                    Console.WriteLine(e.Message);
                    Console.WriteLine(new string('=', 50));
                    // reponse is declared outside the loop because it is read after the loop ends,
                    // holding the last number that was accepted.
                    string? strReponse;
                    int reponse;
                    bool finBoucle = false;

                    // Each pass reprints the list of choices for the question type, so the user
                    // sees it again after a rejected entry.
                    do
                    {
                        switch (e.QuestionType)
                        {
                            case MessageQuestionType.Ok:
                                Console.WriteLine(CB_UI_Core.ConsolePromptUser_OnMessage_Question_Ok);
                                break;

                            case MessageQuestionType.OkCancel:
                                Console.WriteLine(CB_UI_Core.ConsolePromptUser_OnMessage_Question_OkCancel);
                                break;

                            case MessageQuestionType.AbortRetryIgnore:
                                Console.WriteLine(CB_UI_Core.ConsolePromptUser_OnMessage_Question_AbortRetryIgnore);
                                break;

                            case MessageQuestionType.YesNoCancel:
                                Console.WriteLine(CB_UI_Core.ConsolePromptUser_OnMessage_Question_YesNoCancel);
                                break;

                            case MessageQuestionType.YesNo:
                                Console.WriteLine(CB_UI_Core.ConsolePromptUser_OnMessage_Question_YesNo);
                                break;

                            case MessageQuestionType.RetryCancel:
                                Console.WriteLine(CB_UI_Core.ConsolePromptUser_OnMessage_Question_RetryCancel);
                                break;

                            default:
                                throw new ArgumentException(CB_UI_Core.ConsolePromptUser_OnMessage_Question_ArgumentException.ToFormatInvariant(e.QuestionType));
                        }


                        // Each line read is one attempt; text that is not an integer, or a number
                        // not allowed for this question type, leaves finBoucle false and the loop
                        // asks again.
                        strReponse = Console.ReadLine();

                        // int.TryParse returns false for null, empty or non-numeric text, so such
                        // input just repeats the prompt.
                        if (int.TryParse(strReponse, out reponse))
                        {
                            switch (e.QuestionType)
                            {
                                case MessageQuestionType.Ok:
                                    if (reponse == 1)
                                    {
                                        e.Reponse = UserMessageResponse.Ok;
                                        finBoucle = true;
                                    }
                                    break;

                                case MessageQuestionType.OkCancel:
                                    if (reponse == 1 || reponse == 2)
                                    {
                                        // The typed number is cast straight to
                                        // UserMessageResponse, so the accepted numbers are the
                                        // enum's underlying values; for OkCancel, typing 2 gives
                                        // the member whose value is 2.
                                        e.Reponse = (UserMessageResponse)reponse;
                                        finBoucle = true;
                                    }
                                    break;

                                case MessageQuestionType.AbortRetryIgnore:
                                    // AbortRetryIgnore accepts only 3, 4 or 5; a typed 1 is
                                    // rejected and the prompt is shown again.
                                    if (reponse == 3 || reponse == 4 || reponse == 5)
                                    {
                                        e.Reponse = (UserMessageResponse)reponse;
                                        finBoucle = true;
                                    }
                                    break;

                                case MessageQuestionType.YesNoCancel:
                                    // YesNoCancel accepts 6, 7 or 2, which are the same values as
                                    // the YesNo and OkCancel branches use for those answers.
                                    if (reponse == 6 || reponse == 7 || reponse == 2)
                                    {
                                        e.Reponse = (UserMessageResponse)reponse;
                                        finBoucle = true;
                                    }
                                    break;

                                case MessageQuestionType.YesNo:
                                    if (reponse == 6 || reponse == 7)
                                    {
                                        e.Reponse = (UserMessageResponse)reponse;
                                        finBoucle = true;
                                    }
                                    break;

                                case MessageQuestionType.RetryCancel:
                                    if (reponse == 4 || reponse == 2)
                                    {
                                        // This branch only ends the loop; the answer is stored by
                                        // the assignment after the loop.
                                        finBoucle = true;
                                    }

                                    break;
                                default:
                                    throw new ArgumentException(CB_UI_Core.ConsolePromptUser_OnMessage_Question_ArgumentException.ToFormatInvariant(e.QuestionType));
                            }
                        }
                    } while (!finBoucle);

                    // Stores the last accepted number. For RetryCancel this is the only
                    // assignment: typing "abc" then "4" fails the parse once, accepts 4, and
                    // stores the member with value 4. For the other question types it writes the
                    // same value again.
                    e.Reponse = (UserMessageResponse)reponse;

                    break;

                default:
                    throw new ArgumentException(CB_UI_Core.ConsolePromptUser_OnMessage_TypeMessage_ArgumentException.ToFormatInvariant(e.TypeMessage));
            }

            // Runs only after the switch, so the base class gets the event with Reponse already
            // set for questions.
            base.OnMessage(e);
        }
    }
}
