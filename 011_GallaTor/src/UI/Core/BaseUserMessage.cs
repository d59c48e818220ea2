/*
 * Turns user messages into log entries: each public Message method wraps its arguments in a
 * UserMessageEventArgs and passes it to the overridable OnMessage, which writes a framed block
 * through the InnerLogWriter supplied by the derived class. MessageException first flattens an
 * exception and its whole inner chain into two texts, a short one for display and a detailed one
 * with stack traces and Data entries. MessageQuestion reads the answer back from the same event
 * args after OnMessage returns, so the response travels on that object.
 */
using System;
using System.Diagnostics;
using System.Text;

using GallaTor.Extensions;
using GallaTor.Common;

namespace GallaTor.UI.Core
{
    /// <summary>
    /// Classe de base pour traiter les messages à l'utilisateur
    /// </summary>
    public abstract class BaseUserMessage
    {

        /// <summary>
        /// Instance of a log writer implementation
        /// </summary>
        protected abstract BaseLogWriter InnerLogWriter { get; }

        /// <summary>
        /// Message à l'utilisateur
        /// </summary>
        /// <remarks>
        /// Il faut envoyer une instance de <see cref="UserMessageEventArgs"/> à l'implémentation.
        /// </remarks>
        protected virtual void OnMessage(UserMessageEventArgs eMessageArgs)
        {
            // A null argument throws before anything is logged, while a missing log writer below
            // makes the call a silent no-op.
            if (eMessageArgs is null)
                throw new ArgumentNullException(nameof(eMessageArgs));

            // Returning null from InnerLogWriter disables the log entry without raising an error.
            if (InnerLogWriter is null)
                return;

            InnerLogWriter.LoggerEmptyLine();
            // The entry opens with a blank line and a 66-character underscore rule; the same rule
            // and a blank line close it, so consecutive entries stay visually separated.
            InnerLogWriter.Logger(LogMode.NewLineNoHour, '_', 66);
            // The heading is the only line stamped with the hour; any type not listed falls to the
            // generic message heading.
            switch (eMessageArgs.TypeMessage)
            {
                case UserMessageType.Information:
                    InnerLogWriter.Logger(LogMode.NewLineWithHour, CB_UI_Core.BaseUserMessage_OnMessage_Info_Titel);
                    break;
                case UserMessageType.Warning:
                    InnerLogWriter.Logger(LogMode.NewLineWithHour, CB_UI_Core.BaseUserMessage_OnMessage_Warning_Titel);
                    break;
                case UserMessageType.Question:
                    InnerLogWriter.Logger(LogMode.NewLineWithHour, CB_UI_Core.BaseUserMessage_OnMessage_Question_Titel);
                    break;
                case UserMessageType.Critical:
                    InnerLogWriter.Logger(LogMode.NewLineWithHour, CB_UI_Core.BaseUserMessage_OnMessage_Error_Titel);
                    break;
                case UserMessageType.Exception:
                    InnerLogWriter.Logger(LogMode.NewLineWithHour, CB_UI_Core.BaseUserMessage_OnMessage_Exception_Titel);
                    break;
                default:
                    InnerLogWriter.Logger(LogMode.NewLineWithHour, CB_UI_Core.BaseUserMessage_OnMessage_Message_Titel);
                    break;
            }

            // For exceptions, DetailException is appended directly to Message with no separator,
            // so the detailed text follows the short one on the same logged value.
            if (eMessageArgs.TypeMessage == UserMessageType.Exception)
            {
                InnerLogWriter.Logger(LogMode.NewLineNoHour, eMessageArgs.Titre);
                InnerLogWriter.Logger(LogMode.NewLineNoHour, eMessageArgs.Message + eMessageArgs.DetailException);
            }
            else
            {
                InnerLogWriter.Logger(LogMode.NewLineNoHour, eMessageArgs.Titre);
                InnerLogWriter.Logger(LogMode.NewLineNoHour, eMessageArgs.Message);
            }

            // The base reads Reponse at the moment it runs, so an override that asks the user must
            // store the answer before calling the base if the logged response is to be the real
            // one.
            if (eMessageArgs.TypeMessage == UserMessageType.Question)
            {
                InnerLogWriter.LoggerEmptyLine();
                InnerLogWriter.Logger(LogMode.NewLineNoHour, CB_UI_Core.BaseUserMessage_OnMessage_Response_Result, eMessageArgs.Reponse.ToString());
                InnerLogWriter.LoggerEmptyLine();
            }

            // The stack section is skipped when Stack is null or empty, for example for
            // information messages, which pass no trace.
            if (!string.IsNullOrEmpty(eMessageArgs.Stack))
            {
                InnerLogWriter.Logger(LogMode.NewLineNoHour, '-', 66);
                InnerLogWriter.Logger(LogMode.NewLineNoHour, CB_UI_Core.BaseUserMessage_OnMessage_Stack_Message);
                InnerLogWriter.LoggerEmptyLine();
                InnerLogWriter.Logger(LogMode.NewLineNoHour, eMessageArgs.Stack);
            }
            InnerLogWriter.Logger(LogMode.NewLineNoHour, '_', 66); InnerLogWriter.LoggerEmptyLine();
        }


        #region message

        /// <summary>
        /// Envoie un message informatif à l'utilisateur.
        /// </summary>
        /// <param name="sTitre">Titre du message à afficher.</param>
        /// <param name="sMessage">Message à afficher</param>
        public void MessageInformation(string sTitre, string sMessage, params object[] args)
        {
            // Passing null as the trace means the logged entry has no stack section.
            var evt = new UserMessageEventArgs(UserMessageType.Information, sTitre, sMessage, null, args);
            OnMessage(evt);
        }

        /// <summary>
        /// Envoie un message d'avertissement à l'utilisateur.
        /// </summary>
        /// <param name="sTitre">Titre du message à afficher.</param>
        /// <param name="sMessage">Message à afficher</param>
        /// <param name="stack">StackTrace de l'appelant.</param>
        public void MessageWarning(string sTitre, string sMessage, StackTrace stack, params object[] args)
        {
            var evt = new UserMessageEventArgs(UserMessageType.Warning, sTitre, sMessage, stack, args);
            OnMessage(evt);
        }

        /// <summary>
        /// Envoie un message d'erreur à l'utilisateur.
        /// </summary>
        /// <param name="sTitre">Titre du message à afficher.</param>
        /// <param name="sMessage">Message à afficher</param>
        public void MessageCritical(string sTitre, string sMessage, StackTrace stack, params object[] args)
        {
            var evt = new UserMessageEventArgs(UserMessageType.Critical, sTitre, sMessage, stack, args);
            OnMessage(evt);
        }

        /// <summary>
        /// Envoie un message d'interrogation à l'utilisateur.
        /// </summary>
        /// <param name="questionType">Boutons à afficher à l'utilisateur.</param>
        /// <param name="sTitre">Titre du message à afficher.</param>
        /// <param name="sMessage">Message à afficher</param>
        /// <returns>Réponse de l'utilisateur</returns>
        public UserMessageResponse MessageQuestion(MessageQuestionType questionType, string sTitre, string sMessage, params object[] args)
        {
            // This overload takes the button set instead of a StackTrace, so questions carry no
            // caller trace.
            var evt = new UserMessageEventArgs(questionType, sTitre, sMessage, args);
            OnMessage(evt);
            // The answer is read from the same instance after OnMessage, so whatever an override
            // stores in Reponse is what the caller receives.
            return evt.Reponse;
        }

        /// <summary>
        /// Envoie un message d'erreur à partir d'une exception à l'utilisateur.
        /// </summary>
        /// <param name="ex">Exception à formatter, afficher</param>
        public void MessageException(Exception ex)
        {

            // Two buffers are filled in parallel: msg gets the short readable text, stack gets the
            // same lines plus traces and extra data.
            var msg = new StringBuilder();
            var stack = new StringBuilder();
            if (ex is null)
            {
                // With no exception, msg holds only the generic error text and the detail buffer
                // stays empty.
                msg.Append(CB_UI_Core.BaseUserMessage_MessageException_UnknownErrorOccured);
            }
            else
            {
                // TargetSite is null for an exception that was never thrown; the location lines
                // are then left out.
                var iMethode = ex.TargetSite;
                var sbParams = new StringBuilder();
                
                // The counter marks the first parameter so that ", " goes only between names; a
                // method Save(string path, bool force) gives "path, force".
                var i = 0;
                foreach (var param in iMethode?.GetParameters() ?? Array.Empty<System.Reflection.ParameterInfo>())
                {
                    if (i != 0)
                        sbParams = sbParams.Append(", ");

                    sbParams = sbParams.Append(param.Name);
                    i += 1;
                }
                if (iMethode is not null)
                {
                    // The location line, built from the declaring type's full name, the method
                    // name and the parameter names, goes into both buffers.
                    msg.AppendLine(CB_UI_Core.BaseUserMessage_MessageException_ErrorLocation.ToFormatInvariant(iMethode.DeclaringType.FullName, iMethode.Name, sbParams.ToString()));
                    stack.AppendLine(CB_UI_Core.BaseUserMessage_MessageException_ErrorLocation.ToFormatInvariant(iMethode.DeclaringType.FullName, iMethode.Name, sbParams.ToString()));
                }

                msg.AppendLine();
                stack.AppendLine();

                msg.AppendLine(ex.Message);
                stack.AppendLine(ex.Message);

                stack.AppendLine();
                // Only the detail buffer receives the stack trace.
                stack.AppendLine(CB_UI_Core.BaseUserMessage_MessageException_StackTrace);
                stack.AppendLine(ex.StackTrace);

                // Each Data entry becomes one line, so a key "Id" with value 42 is written as
                // "[Id]=42".
                if (ex.Data.Count > 0)
                {
                    stack.AppendLine();
                    stack.AppendLine(CB_UI_Core.BaseUserMessage_MessageException_AdditionalData);


                    foreach (System.Collections.DictionaryEntry de in ex.Data)
                    {
                        stack.AppendLine("[{0}]={1}".ToFormatInvariant(de.Key, de.Value));
                    }
                }


                if (ex.InnerException is not null)
                {
                    var oInnerExep = ex.InnerException;
                    // The loop follows InnerException until it reaches null, so every level of the
                    // chain is reported from outermost to innermost.
                    while (!(oInnerExep is null))
                    {

                        // Each inner level starts with a blank line in both buffers.
                        msg.AppendLine();
                        stack.AppendLine();

                        msg.AppendLine(CB_UI_Core.BaseUserMessage_MessageException_InternalError.ToFormatInvariant(oInnerExep.Message));

                        // The 50 dashes are appended without a line break, so the separator and
                        // the inner error text share one line.
                        stack.Append('-', 50);
                        stack.AppendLine(CB_UI_Core.BaseUserMessage_MessageException_InternalError.ToFormatInvariant(oInnerExep.Message));
                        stack.AppendLine(CB_UI_Core.BaseUserMessage_MessageException_InternalStackTrace);
                        stack.AppendLine(oInnerExep.StackTrace);
                        // Inner exceptions list their Data entries in the same "[key]=value" form
                        // as the outer one.
                        if (oInnerExep.Data.Count > 0)
                        {
                            stack.AppendLine();
                            stack.AppendLine(CB_UI_Core.BaseUserMessage_MessageException_AdditionalData);
                            foreach (System.Collections.DictionaryEntry de in oInnerExep.Data)
                            {
                                stack.AppendLine("[{0}]={1}".ToFormatInvariant(de.Key, de.Value));
                            }
                        }

                        oInnerExep = oInnerExep.InnerException;
                    }
                }
            }

            // The event uses the Exception type with only an Ok button; the short text is the
            // message and the detailed text is the last argument.
            var evt = new UserMessageEventArgs(UserMessageType.Exception, MessageQuestionType.Ok, CB_UI_Core.BaseUserMessage_MessageException_Message_Titel, msg.ToString(), null, stack.ToString());
            OnMessage(evt);
        }
        #endregion
    }
}
