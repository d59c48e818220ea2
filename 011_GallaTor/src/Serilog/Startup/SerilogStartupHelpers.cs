using Microsoft.Extensions.Configuration;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Logging;
using Serilog;
using Serilog.Debugging;
using Serilog.Events;
using ILogger = Microsoft.Extensions.Logging.ILogger;

namespace GallaTor.Serilog.Startup;

/// <summary>
///     Méthodes d'aide utilisées durant la configuration du journal des événements.
/// </summary>
public static class SerilogStartupHelpers
{
    /// <summary>
    ///     Configure le logger à la demande de paramètres provenant de la configuration (fichier de configuration , etc.) ainsi
    ///     que des paramètres de ligne de commandes.
    /// </summary>
    /// <param name="loggerFactory">Usine abstraite permettant de créer des instances de type <see cref="ILogger" />.</param>
    /// <param name="services">Services de l'application.</param>
    /// <param name="config">Configuration de l'application.</param>
    /// <param name="additionnalLoggerConfiguration">
    ///     Action à exécuter pour venir modifier la configuration établie dans cette
    ///     méthode.
    /// </param>
    public static void SetupSerilog(SerilogFactory loggerFactory, IServiceCollection services, IConfigurationRoot config, Action<LoggerConfiguration, SerilogSinks, LogEventLevel> additionnalLoggerConfiguration)
    {
        // The logger below comes from the caller's factory. The new SerilogFactory built further
        // down is only registered, not used for these messages.
        loggerFactory = loggerFactory ?? throw new ArgumentNullException(nameof(loggerFactory));
        ILogger logger = loggerFactory.CreateLogger(nameof(SetupSerilog));

        logger.LogInformation("Begin setting up Logger (SeriLog)");

        string halfLineUp = new('=', 60);
        // 137 characters: two 60-character halves plus the 17 of " [SERILOG ERROR] ", so the
        // closing line is as wide as the header.
        string fullLineDown = new('=', 60 + 17 + 60);

        // SelfLog is process-wide and reports Serilog's own internal failures, such as a failing
        // sink. It writes them to the console, framed by the lines above.
        SelfLog.Enable(msg =>
        {
            Console.WriteLine($"{halfLineUp} [SERILOG ERROR] {halfLineUp}\n{msg}\n{fullLineDown}");
        });

        // Récupère le niveau de journalisation minimum désiré depuis la config
        LogEventLevel minimumLevel = config.GetValue<LogEventLevel>("Serilog:MinimumLevel");

        // When the key is absent, minimumLevel is Verbose, the enum's default. The guard avoids
        // formatting the argument when Information is disabled.
        if (logger.IsEnabled(LogLevel.Information))
        {
            logger.LogInformation("Logger : Configure Serilog (Minimum Level : {MinLevel})", minimumLevel);
        }

        // logConfig stays at Verbose. minimumLevel only reaches it through the callback, since the
        // constructor's default configuration is replaced by RegisterDefaultConfiguration below.
        logger.LogInformation("Logger : Register LoggerFactory in dependency injection container.");

        // Créer une configuration de journalisation (ne PAS spécifier le niveau ici, cette valeur sera écrasée par
        // l'application par la suite).
        LoggerConfiguration logConfig = new LoggerConfiguration()
            .MinimumLevel.Verbose()
            .MinimumLevel.Override("Microsoft", LogEventLevel.Information)
            .MinimumLevel.Override("System", LogEventLevel.Information);

        // Le logger doit écrire par défaut la trace dans la console.
        SerilogSinks sink = SerilogSinks.Console;

        // Appel de la méthode permettant de configurer Serilog à l'extérieur de cette bibliothèque (permet de spécifier
        // le niveau minimal de Microsoft, de rendre la journalisation temp réel dans un sink externe tel que Serilog-
        // Logstash ou Serilog-AmazonCloudWatch, etc.
        additionnalLoggerConfiguration(logConfig, sink, minimumLevel);

        // On crée une usine d'instances de type SerilogLogger.
        SerilogFactory serilogLoggerFactory = SerilogFactory.Create(sink, minimumLevel);

        // On enregistre la config par défaut.
        // A LoggerConfiguration builds one logger only: the factory and the DI Serilog logger share it.
        global::Serilog.Core.Logger serilogLogger = logConfig.CreateLogger();
        serilogLoggerFactory.RegisterDefaultConfiguration(new LoggerConfiguration().MinimumLevel.Verbose().WriteTo.Sink(serilogLogger));

        _ = services.AddSerilog(serilogLogger, true);

        // On enregistre une instance de type ILoggerFactory dans le conteneur d'injection de dépendances (on ne fait rien d'autre ici).
        // Une instance de type ILoggerFactory peut ensuite être injectée. Par la suite, on peut utiliser la
        // méthode CreateLogger afin d'obtenir une instance de type ILogger.
        _ = services.AddSingleton<ILoggerFactory>(serilogLoggerFactory);

        logger.LogInformation("Finished setting up Logger");
    }
}
