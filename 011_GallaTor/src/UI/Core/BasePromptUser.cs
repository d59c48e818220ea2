#nullable enable

using System;
using System.Diagnostics;
using System.Text;

using Microsoft.Extensions.Logging;

using GallaTor.Extensions;


namespace GallaTor.UI.Core;


/// <summary>
/// Classe de base pour la gestion de l'interface avec l'utilisateur
/// </summary>
#pragma warning disable CA1515 // Consider making public types internal
public abstract class BasePromptUser
#pragma warning restore CA1515 // Consider making public types internal
  {
  #region Methods

  /// <summary>
  /// Affiche un message d'information
  /// </summary>
  /// <param name="titre">Titre</param>
  /// <param name="message">Message</param>
  /// <param name="args">Arguments éventuels au message</param>
  public void MessageInformation(string titre, string message, params object[] args)
    {
    // Null logger means the message is shown but never logged.
    MessageInformation(null!, titre, message, args);
    }


  /// <summary>
  /// Affiche un message d'information
  /// </summary>
  /// <param name="logger">ILogger pour la journalisation du message</param>
  /// <param name="titre">Titre</param>
  /// <param name="message">Message</param>
  /// <param name="args">Arguments éventuels au message</param>
  public void MessageInformation(ILogger logger, string titre, string message, params object[] args)
    {
    // Information messages carry no stack.
    UserMessageEventArgs m = new UserMessageEventArgs(logger, UserMessageType.Information, titre, message, null!, args);
    OnMessage(m);
    }


  /// <summary>
  /// Affiche un message d'avertissement
  /// </summary>
  /// <param name="titre">Titre</param>
  /// <param name="message">Message</param>
  /// <param name="stack">Stack permettant de connaître l'origine du message</param>
  /// <param name="args">Arguments éventuels au message</param>
  public void MessageWarning(string titre, string message, StackTrace stack, params object[] args)
    {
    MessageWarning(null!, titre, message, stack, args);
    }


  /// <summary>
  /// Affiche un message d'avertissement
  /// </summary>
  /// <param name="logger">ILogger pour la journalisation du message</param>
  /// <param name="titre">Titre</param>
  /// <param name="message">Message</param>
  /// <param name="stack">Stack permettant de connaître l'origine du message</param>
  /// <param name="args">Arguments éventuels au message</param>
  public void MessageWarning(ILogger logger, string titre, string message, StackTrace? stack, params object[] args)
    {
    // Stack may be null; HasStack then selects the log format without it.
    UserMessageEventArgs m = new UserMessageEventArgs(logger, UserMessageType.Warning, titre, message, stack!, args);
    OnMessage(m);
    }


  /// <summary>
  /// Affiche un message critique
  /// </summary>
  /// <param name="titre">Titre</param>
  /// <param name="message">Message</param>
  /// <param name="stack">Stack permettant de connaître l'origine du message</param>
  /// <param name="args">Arguments éventuels au message</param>
  public void MessageCritical(string titre, string message, StackTrace stack, params object[] args)
    {
    MessageCritical(null!, titre, message, stack, args);
    }


  /// <summary>
  /// Affiche un message critique
  /// </summary>
  /// <param name="logger">ILogger pour la journalisation du message</param>
  /// <param name="titre">Titre</param>
  /// <param name="message">Message</param>
  /// <param name="stack">Stack permettant de connaître l'origine du message</param>
  /// <param name="args">Arguments éventuels au message</param>
  public void MessageCritical(ILogger logger, string titre, string message, StackTrace stack, params object[] args)
    {
    UserMessageEventArgs m = new UserMessageEventArgs(logger, UserMessageType.Critical, titre, message, stack, args);
    OnMessage(m);
    }


  /// <summary>
  /// Pose une question
  /// </summary>
  /// <param name="questionType">Type de réponse attentu</param>
  /// <param name="titre">Titre</param>
  /// <param name="message">Message</param>
  /// <param name="args">Arguments éventuels au message</param>
  public UserMessageResponse MessageQuestion(MessageQuestionType questionType, string titre, string message, params object[] args)
    {
    // The answer is read back from the event args after OnMessage, so an override must set
    // Reponse.
    return MessageQuestion(null!, questionType, titre, message, args);
    }


  /// <summary>
  /// Pose une question
  /// </summary>
  /// <param name="logger">ILogger pour la journalisation du message</param>
  /// <param name="questionType">Type de réponse attentu</param>
  /// <param name="titre">Titre</param>
  /// <param name="message">Message</param>
  /// <param name="args">Arguments éventuels au message</param>
  public UserMessageResponse MessageQuestion(ILogger logger, MessageQuestionType questionType, string titre, string message, params object[] args)
    {
    UserMessageEventArgs m = new UserMessageEventArgs(logger, questionType, titre, message, args);
    OnMessage(m);
    return m.Reponse;
    }


  /// <summary>
  /// Affiche le message associé à une exception
  /// </summary>
  /// <param name="ex">Exception</param>
  public void MessageException(Exception ex)
    {
    MessageException(null!, ex);
    }


  /// <summary>
  /// Affiche le message associé à une exception
  /// </summary>
  /// <param name="logger">ILogger pour la journalisation du message</param>
  /// <param name="ex">Exception</param>
  public void MessageException(ILogger logger, Exception ex)
    {
    // Two texts are built: a short one for the user, and a detailed one with stacks and data for
    // the log.
    StringBuilder sb = new StringBuilder();
    StringBuilder sbStackTrace = new StringBuilder();

    // A null exception still yields a generic error message rather than throwing.
    if( ex == null )
      {
      sb.Append(CB_UI_Core.BasePromptUser_MessageException_UnknownErrorOccured);
      }
    else
      {
      string loc = ex.GetErrorLocation();
      sb.AppendLine(loc);
      sbStackTrace.AppendLine(loc);

      sb.AppendLine();
      sbStackTrace.AppendLine();

      sb.AppendLine(ex.Message);
      sbStackTrace.AppendLine(ex.Message);
      sbStackTrace.AppendLine();
      sbStackTrace.AppendLine(CB_UI_Core.BasePromptUser_MessageException_StackTrace);
      sbStackTrace.AppendLine(ex.StackTrace);
      if (ex.Data.Count > 0)
        {
        sbStackTrace.AppendLine();
        sbStackTrace.AppendLine(CB_UI_Core.BasePromptUser_MessageException_AdditionalData);
        sbStackTrace.Append(ex.Data.EnumerateToString());
        }

      if( ex.InnerException != null )
        {
        // Walks the whole inner chain, outermost first, adding one block per level.
        for(Exception inner = ex.InnerException; inner != null; inner = inner.InnerException)
          {
          sb.AppendLine();
          sbStackTrace.AppendLine();

          sb.AppendLine(CB_UI_Core.BasePromptUser_MessageException_InternalError.ToFormatInvariant(inner.Message));
          // A line of 50 dashes separates each inner exception in the detail.
          sbStackTrace.Append('-', 50);
          sbStackTrace.AppendLine(CB_UI_Core.BasePromptUser_MessageException_InternalError.ToFormatInvariant(inner.Message));
          sbStackTrace.AppendLine(CB_UI_Core.BasePromptUser_MessageException_InternalStackTrace);
          sbStackTrace.AppendLine(inner.StackTrace);
          if (inner.Data.Count > 0)
            {
            sbStackTrace.AppendLine();
            sbStackTrace.AppendLine(CB_UI_Core.BasePromptUser_MessageException_AdditionalData);
            sbStackTrace.Append(inner.Data.EnumerateToString());
            }
          }
        }
      }

    // The detail goes in as DetailException, and only the Exception case of OnMessage appends it
    // to the logged text.
    UserMessageEventArgs m = new UserMessageEventArgs(logger, UserMessageType.Exception, MessageQuestionType.Ok, CB_UI_Core.BasePromptUser_MessageException_Message_Titel, sb.ToString(), null, sbStackTrace.ToString());
    OnMessage(m);
    }


  /// <summary>
  /// Inner method which process the message
  /// </summary>
  protected virtual void OnMessage(UserMessageEventArgs e)
    {
    if (e == null) throw new ArgumentNullException(nameof(e));

    if (e.Logger == null) return;

    ILogger logger = e.Logger;
    // Each message type maps to a log level: Critical and Exception log as errors, Question and
    // unknown types as information.
    switch (e.TypeMessage)
      {
      case UserMessageType.Information:
        if (logger.IsEnabled(LogLevel.Information))
          {
          if (e.HasStack)
            logger.LogInformation(CB_UI_Core.BasePromptUser_OnMessage_LogMessageWithStack.ToFormatInvariant(e.Titre, e.Message, e.Stack));
          else
            logger.LogInformation(CB_UI_Core.BasePromptUser_OnMessage_LogMessage.ToFormatInvariant(e.Titre, e.Message));
          }
        break;

      case UserMessageType.Warning:
        if (logger.IsEnabled(LogLevel.Warning))
          {
          if (e.HasStack)
            logger.LogWarning(CB_UI_Core.BasePromptUser_OnMessage_LogMessageWithStack.ToFormatInvariant(e.Titre, e.Message, e.Stack));
          else
            logger.LogWarning(CB_UI_Core.BasePromptUser_OnMessage_LogMessage.ToFormatInvariant(e.Titre, e.Message));
          }
        break;

      // Questions also log the answer, so an override must set it before calling this base.
      case UserMessageType.Question:
        if (logger.IsEnabled(LogLevel.Information))
          {
          if (e.HasStack)
            logger.LogInformation(CB_UI_Core.BasePromptUser_OnMessage_LogQuestionWithStack.ToFormatInvariant(e.Titre, e.Message, e.Reponse, e.Stack));
          else
            logger.LogInformation(CB_UI_Core.BasePromptUser_OnMessage_LogQuestion.ToFormatInvariant(e.Titre, e.Message, e.Reponse));
          }
        break;

      case UserMessageType.Critical:
        if (logger.IsEnabled(LogLevel.Error))
          {
          if (e.HasStack)
            logger.LogError(CB_UI_Core.BasePromptUser_OnMessage_LogMessageWithStack.ToFormatInvariant(e.Titre, e.Message, e.Stack));
          else
            logger.LogError(CB_UI_Core.BasePromptUser_OnMessage_LogMessage.ToFormatInvariant(e.Titre, e.Message));
          }
        break;

      case UserMessageType.Exception:
        if (logger.IsEnabled(LogLevel.Error))
          {
          if (e.HasStack)
            logger.LogError(CB_UI_Core.BasePromptUser_OnMessage_LogMessageWithStack.ToFormatInvariant(e.Titre, e.Message + e.DetailException, e.Stack));
          else
            logger.LogError(CB_UI_Core.BasePromptUser_OnMessage_LogMessage.ToFormatInvariant(e.Titre, e.Message + e.DetailException));
          }
        break;

      default:
        if (logger.IsEnabled(LogLevel.Information))
          {
          if (e.HasStack)
            logger.LogInformation(CB_UI_Core.BasePromptUser_OnMessage_LogMessageWithStack.ToFormatInvariant(e.Titre, e.Message, e.Stack));
          else
            logger.LogInformation(CB_UI_Core.BasePromptUser_OnMessage_LogMessage.ToFormatInvariant(e.Titre, e.Message));
          }
        break;
      }
    }
  #endregion Methods
  }
