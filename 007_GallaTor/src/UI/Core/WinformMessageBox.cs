/*
 * Shows user messages as WinForms message boxes and then hands the same arguments on to the base
 * handling. The icon is picked from the message type, and QuestionType is cast straight into the
 * button set. Only a question reads the dialog result, which is turned back into a
 * UserMessageResponse on the arguments. Whether the base side gets a log writer is fixed once, by
 * the constructor flag.
 */
#region using directives

using System;
using System.Windows.Forms;

using GallaTor.Common;

#endregion

namespace GallaTor.UI.Core
{
    public sealed class WinformMessageBox : BaseUserMessage
    {
        // - Attributs -
        private readonly bool _logMessage;

        /// <summary>
        /// The flag is kept for the object's lifetime and only read by InnerLogWriter.
        /// </summary>
        public WinformMessageBox(bool logMessage)
        {
            _logMessage = logMessage;
        }

        /// <summary>
        /// Gives the shared MessageLogger writer only when logging was asked for at construction,
        /// and null otherwise.
        /// </summary>
        protected override BaseLogWriter InnerLogWriter => _logMessage ? MessageLogger.LogWriter : null;

        protected override void OnMessage(UserMessageEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            // A plain numeric cast with no mapping, so the values of QuestionType must line up
            // with those of MessageBoxButtons for the right buttons to appear.
            MessageBoxButtons buttons = (MessageBoxButtons)e.QuestionType;

            switch (e.TypeMessage)
            {
                case UserMessageType.Information:
                    {
                        MessageBox.Show(e.Message, e.Titre, buttons, MessageBoxIcon.Asterisk);
                        break;
                    }

                case UserMessageType.Warning:
                    {
                        MessageBox.Show(e.Message, e.Titre, buttons, MessageBoxIcon.Exclamation);
                        break;
                    }

                case UserMessageType.Question:
                    {
                        // Button1 is preselected and no MessageBoxOptions flags are passed (0).
                        DialogResult reponse = MessageBox.Show(e.Message, e.Titre, buttons, MessageBoxIcon.Question,
                            MessageBoxDefaultButton.Button1, 0);

                        // Each DialogResult maps onto the response of the same name, so the caller
                        // can read e.Reponse once OnMessage returns.
                        switch (reponse)
                        {
                            case DialogResult.Abort:
                                e.Reponse = UserMessageResponse.Abort;
                                break;

                            case DialogResult.Cancel:
                                e.Reponse = UserMessageResponse.Cancel;
                                break;

                            case DialogResult.Ignore:
                                e.Reponse = UserMessageResponse.Ignore;
                                break;

                            case DialogResult.No:
                                e.Reponse = UserMessageResponse.No;
                                break;

                            case DialogResult.OK:
                                e.Reponse = UserMessageResponse.Ok;
                                break;

                            case DialogResult.Retry:
                                e.Reponse = UserMessageResponse.Retry;
                                break;

                            case DialogResult.Yes:
                                e.Reponse = UserMessageResponse.Yes;
                                break;

                            // None or an unmapped result is reported as None, so the caller
                            // always gets a response value.
                            case DialogResult.None:
                            default:
                                e.Reponse = UserMessageResponse.None;
                                break;
                        }

                        break;
                    }

                // Exception and Critical share the same stop icon; they differ only in the type
                // passed on to the base handling.
                case UserMessageType.Exception:
                    {
                        MessageBox.Show(e.Message, e.Titre, buttons, MessageBoxIcon.Hand);
                        break;
                    }

                case UserMessageType.Critical:
                    {
                        MessageBox.Show(e.Message, e.Titre, buttons, MessageBoxIcon.Hand);
                        break;
                    }

                default:
                    // Any other message type throws before the base handling runs, with the type
                    // formatted into the localized resource text.
                    throw new InvalidOperationException(CB_UI_Core.WinformMessageBox_OnMessage_InvalidOperationException_TypeMessage.ToFormatInvariant(e.TypeMessage));
            }

            // Runs after every box that is shown, so for a question the base handling already sees
            // e.Reponse filled in.
            base.OnMessage(e);
        }
    }
}
