/*
 * Exercises the logging pieces: a Serilog factory with named configurations derived from a default
 * one, and JSON output of objects with their hidden values masked. It also covers the program log
 * with its archive and a run log file with a header and a footer. RunLogFile is the smallest
 * concrete log file: it writes fixed header and footer lines and exposes the protected terminate
 * call. That lets the test drive the prepare-then-terminate order.
 */
using System;
using System.IO;
using GallaTor.Common;
using GallaTor.Hosting;
using GallaTor.Hosting.Startup;
using GallaTor.Logging;
using GallaTor.Serilog;
using GallaTor.Tests.Hosting;
using GallaTor.Text;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Logging;
using Serilog;
using Serilog.Events;
using Xunit;

namespace GallaTor.Tests.Logging;

public sealed class RunLogFile(IServiceProvider provider) : BaseLogFile(provider)
{
    protected override void WriteLogHeader(StreamWriter writer) => writer.WriteLine("HEADER");
    protected override void WriteLogFooter(StreamWriter writer, object additionnalData) => writer.WriteLine("FOOTER " + additionnalData);
    /// <summary>
    /// Exposes InternalTerminate; the line count passed here is what the footer prints.
    /// </summary>
    public void Terminate(int lines) => InternalTerminate(lines);
}

// The program log (MessageLogger) is one file per process: the classes that write it run one at a time.
[Collection("MessageLogger")]
public class LoggingTests
{
    [Fact]
    public void SerilogFactoryWritesThroughNamedConfigurations()
    {
        var main = new ListSink();
        var audit = new ListSink();
        using var factory = SerilogFactory.Create(SerilogSinks.Console, LogEventLevel.Information);
        factory.RegisterDefaultConfiguration(new LoggerConfiguration().WriteTo.Sink(main));
        // The derived configuration keeps the default's sink and adds its own, so one message
        // reaches both lists.
        factory.RegisterFromDefaultConfiguration("AUDIT", lc => lc.WriteTo.Sink(audit));

        factory.SetCurrentConfigurationTo("AUDIT");
        factory.CreateLogger("Facturation").LogInformation("Facture {Num} validée", 12);

        Assert.Equal(["Facture 12 validée"], audit.Messages);
        Assert.Equal(["Facture 12 validée"], main.Messages);
        factory.UnregisterConfiguration("AUDIT");
        // Dropping the current configuration is expected to fall back to DEFAULT.
        Assert.Equal("DEFAULT", factory.CurrentConfigName);
    }

    [Fact]
    public void SerilogFactoryDerivesTwiceFromAConfigurationThatHasNotLoggedYet()
    {
        var main = new ListSink();
        using var factory = SerilogFactory.Create(SerilogSinks.Debug, LogEventLevel.Information);
        factory.RegisterDefaultConfiguration(new LoggerConfiguration().WriteTo.Sink(main));
        // Two configurations are derived with no extra setup before anything has been logged. Both
        // must still write to the default's sink.
        factory.RegisterFromDefaultConfiguration("AUDIT", null);
        factory.RegisterFromDefaultConfiguration("EXPORT", null);

        factory.CreateLogger("Facturation").LogInformation("Défaut");
        factory.SetCurrentConfigurationTo("EXPORT");
        factory.CreateLogger("Facturation").LogInformation("Export");

        Assert.Equal(["Défaut", "Export"], main.Messages);
        // Deriving from a name that was never registered throws, and the message names the missing
        // configuration.
        var ex = Assert.Throws<InvalidOperationException>(() => factory.RegisterFromExistingConfiguration("ABSENTE", "NOUVELLE", null));
        Assert.Contains("ABSENTE", ex.Message);
    }

    [Fact]
    public void SerilogFactoryNamesTheUnknownConfiguration()
    {
        using var factory = SerilogFactory.Create(SerilogSinks.Debug, LogEventLevel.Information);
        var ex = Assert.Throws<InvalidOperationException>(() => factory.SetCurrentConfigurationTo("ABSENTE"));
        Assert.Contains("ABSENTE", ex.Message);
    }

    [Fact]
    public void ObjectLoggedAsJsonHidesItsSecrets()
    {
        // The masking is expected both with indented output and with camel-case names, so the
        // masked property follows the serializer options given.
        var json = LoggingHelper.ConvertToJsonForLog(null, new StartToken { AdGenericPassword = "p@ss-Secret" },
            new System.Text.Json.JsonSerializerOptions { WriteIndented = true });

        Assert.DoesNotContain("p@ss-Secret", json);
        Assert.Contains("\"AdGenericPassword\": \"********\"", json);
        json = LoggingHelper.ConvertToJsonForLog(null, new StartToken { AdGenericPassword = "p@ss-Secret" },
            new System.Text.Json.JsonSerializerOptions { PropertyNamingPolicy = System.Text.Json.JsonNamingPolicy.CamelCase });
        Assert.Contains("\"adGenericPassword\":\"********\"", json);

        json = LoggingHelper.ConvertToJsonForLog(null, new Acces());
        // Without options the output is compact, and HideInLog masks each item of the array rather
        // than the whole property.
        Assert.Equal("{\"Nom\":\"prod\",\"Codes\":[\"********\",\"********\"]}", json);
    }

    private sealed class Acces
    {
        public string Nom { get; set; } = "prod";
        [HideInLog] public string[] Codes { get; set; } = ["p@ss-1", "p@ss-2"];
    }

    [Fact]
    public void MessageLoggerWritesTheProgramLogAndArchivesIt()
    {
        MessageLogger.Logger(LogMode.NewLineWithHour, "Traitement {0} terminé", "TEST");
        var logFile = MessageLogger.LogFileName;
        var text = File.ReadAllText(logFile, System.Text.Encoding.GetEncoding(28591));
        // The first write is expected to open the file with the start banner before the logged
        // line.
        Assert.Contains("DEMARRAGE DU PROGRAMME", text);
        Assert.Contains("Traitement TEST terminé", text);

        // Archiving moves the file away. The old file no longer exists, the current name is
        // cleared, and files named after it with a suffix are left in the archive folder, which
        // the test then deletes.
        MessageLogger.Archiver();

        Assert.False(File.Exists(logFile));
        Assert.Equal("", MessageLogger.LogFileName);
        var archives = Directory.GetFiles(MessageLogger.ArchiveLogDirectory.FullName, Path.GetFileNameWithoutExtension(logFile) + "_*.log");
        Assert.NotEmpty(archives);
        Array.ForEach(archives, File.Delete);
    }

    [Fact]
    public void LogFileHasHeaderAndFooter()
    {
        var services = new ServiceCollection();
        services.AddFileSystem();
        var log = new RunLogFile(services.BuildServiceProvider());
        // Terminating before Prepare throws, and so does preparing a second time after
        // termination.
        Assert.Throws<InvalidOperationException>(() => log.Terminate(0));

        log.Prepare("logs/run", "run.log");
        log.Terminate(3);

        // Prepare writes the header and Terminate writes the footer with the count it was given.
        Assert.Equal(["HEADER", "FOOTER 3"], File.ReadAllLines(log.FileName));
        Assert.Throws<InvalidOperationException>(() => log.Prepare("logs/run", "run.log"));
        File.Delete(log.FileName);
    }
}
