/*
 * Checks how UserMessage and PromptUser deliver a formatted message or question: to a console
 * display with redirected input and output, to a console prompt that also writes to a Serilog
 * logger, and, with no display set, to the MessageLogger file. Both are set up through static
 * Initialize calls, so each test sets them first. The MessageLogger collection keeps these tests
 * from running in parallel with the other classes in that collection.
 */
using System;
using System.IO;
using GallaTor.Common;
using GallaTor.Serilog;
using GallaTor.Tests.Hosting;
using GallaTor.UI.Core;
using Microsoft.Extensions.Logging;
using Serilog;
using Serilog.Events;
using Xunit;

namespace GallaTor.Tests.UI;

[Collection("MessageLogger")]
public class UserMessageTests
{
    /// <summary>
    /// Runs action with Console.In reading the given lines and Console.Out captured, then returns
    /// what was written. The finally restores both streams even when action throws, so later tests
    /// see the real console.
    /// </summary>
    private static string WithConsole(string input, Action action)
    {
        var oldIn = Console.In;
        var oldOut = Console.Out;
        var output = new StringWriter();
        Console.SetIn(new StringReader(input));
        Console.SetOut(output);
        try { action(); }
        finally { Console.SetIn(oldIn); Console.SetOut(oldOut); }
        return output.ToString();
    }

    [Fact]
    public void ConsoleQuestionReadsTheAnswer()
    {
        UserMessageResponse reponse = UserMessageResponse.None;
        // Only the third of the five slots gets a display, a console one, so the question below
        // can only be shown through it.
        UserMessage.Initialize(null, null, new ConsoleMessage(false), null, null);

        // Two answer lines are queued. The asserts expect No, and expect the question on the
        // console with {0} replaced by a.txt.
        var output = WithConsole("9\n7\n", () => reponse = UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Sauvegarde", "Écraser le fichier {0} ?", "a.txt"));

        Assert.Equal(UserMessageResponse.No, reponse);
        Assert.Contains("Écraser le fichier a.txt ?", output);
    }

    [Fact]
    public void PromptsGoToTheConsoleAndTheLog()
    {
        var sink = new ListSink();
        // The default configuration adds the in-memory sink, so whatever the Prompt logger writes
        // can be read back from sink.Messages.
        using var factory = SerilogFactory.Create(SerilogSinks.Debug, LogEventLevel.Information);
        factory.RegisterDefaultConfiguration(new LoggerConfiguration().WriteTo.Sink(sink));
        var logger = factory.CreateLogger("Prompt");
        UserMessageResponse reponse = UserMessageResponse.None;
        PromptUser.Initialize(null, null, new ConsolePromptUser(), null, null);

        var output = WithConsole("6\n", () => reponse = PromptUser.MessageQuestion(logger, MessageQuestionType.YesNo, "Import", "Importer {0} lignes ?", 3));
        PromptUser.MessageWarning(logger, "Import", "Fichier {0} vide", "b.csv");

        Assert.Equal(UserMessageResponse.Yes, reponse);
        Assert.Contains("Importer 3 lignes ?", output);
        // The log entry for the question must hold both its formatted text and the answer Yes.
        Assert.Contains(sink.Messages, m => m.Contains("Importer 3 lignes ?") && m.Contains("Yes"));
        Assert.Contains(sink.Messages, m => m.Contains("Fichier b.csv vide"));
    }

    [Fact]
    public void MessagesGoToTheProgramLogWhenNoDisplayIsSet()
    {
        // CB_UI_Core's titles are hidden (empty): the program supplies them, here their key names.
        KeyNameTexts.Use(typeof(UserMessage).Assembly.GetType("GallaTor.UI.Core.CB_UI_Core"));
        // With every slot null, both calls below end up in the file at MessageLogger.LogFileName,
        // and the question returns None because nothing answers it.
        UserMessage.Initialize(null, null, null, null, null);

        UserMessage.MessageInformation("Import", "Fichier {0} importé", "c.csv");
        var reponse = UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Import", "Continuer ?");

        var text = File.ReadAllText(MessageLogger.LogFileName, System.Text.Encoding.GetEncoding(28591));
        Assert.Contains("Fichier c.csv importé", text);
        Assert.Contains("Continuer ?", text);
        Assert.Equal(UserMessageResponse.None, reponse);
    }
}
