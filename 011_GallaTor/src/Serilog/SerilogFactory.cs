using Microsoft.Extensions.Logging;
using Serilog;
using Serilog.Core;
using Serilog.Events;
using Serilog.Extensions.Logging;
using System.Globalization;
using GallaTor.Extensions;
using ILogger = Microsoft.Extensions.Logging.ILogger;

namespace GallaTor.Serilog;

/// <summary>
///     Expose une implémentation de <see cref="ILoggerFactory" /> permettant de créer des instances d'
///     <see cref="ILogger" /> encapsulant des instances de type <see cref="Microsoft.Extensions.Logging.ILogger" />.
///     Cette classe permet aussi de gérer plusieurs configurations pour la création des loggers.
/// </summary>
public sealed class SerilogFactory : ILoggerFactory
{
    /// <summary>
    /// Fallback configuration name: the constructor selects it, and UnregisterConfiguration returns
    /// to it when the current configuration is removed.
    /// </summary>
    private const string DEFAULT_CONFIG_NAME = "DEFAULT";
    /// <summary>
    /// Holds every registered configuration by name; CurrentConfigName is looked up here on each
    /// CreateLogger call.
    /// </summary>
    private readonly Dictionary<string, LoggerConfiguration> _configs;
    /// <summary>
    /// Holds at most one factory per configuration name. It is created with its logger on the first
    /// CreateLogger call and removed with it by TryCleanupLogger.
    /// </summary>
    private readonly Dictionary<string, SerilogLoggerFactory> _factories;
    /// <summary>
    /// Holds the logger that backs the cached factory of the same name; Dispose and
    /// TryCleanupLogger release both.
    /// </summary>
    private readonly Dictionary<string, Logger> _loggers;

    /// <summary>
    ///     Initialise une nouvelle instance de la classe <see cref="SerilogFactory" />.
    /// </summary>
    /// <param name="sink">Entrepôt d'événements auquel envoyer l'information à journaliser.</param>
    /// <param name="logLevel">Niveau minimal de journalisation (MinimumLevel).</param>
    private SerilogFactory(SerilogSinks sink, LogEventLevel logLevel)
    {
        _configs = [];

        // La valeur du minimum level sera écrasée par la suite par l'application (ApplicationSettings).
        LoggerConfiguration defaultConfig = new LoggerConfiguration().MinimumLevel.Is(logLevel);

        // A sink value matched by neither case leaves the default configuration with no output at
        // all.
        switch (sink)
        {
            case SerilogSinks.Console:
                defaultConfig.WriteTo.Console(outputTemplate: "[{Timestamp:yyyy-MM-dd HH:mm:ss} {Level:u3}] {Message:lj}{NewLine}{Exception}", formatProvider: CultureInfo.InvariantCulture);
                break;
            case SerilogSinks.Debug:
                defaultConfig.WriteTo.Debug(outputTemplate: "[{Timestamp:yyyy-MM-dd HH:mm:ss} {Level:u3}] {Message:lj}{NewLine}{Exception}", formatProvider: CultureInfo.InvariantCulture);
                break;
        }

        _loggers = [];
        _factories = [];

        // On enregistre la configuration par défaut.
        RegisterDefaultConfiguration(defaultConfig);

        this.CurrentConfigName = DEFAULT_CONFIG_NAME;
    }

    /// <summary>
    ///     Obtient le nom de la configuration actuellement utilisée, permettant de créer des
    ///     instances de type <see cref="ILogger" />.
    /// </summary>
    public string CurrentConfigName { get; private set; }

    /// <summary>
    ///     Crée une nouvelle instance de type <see cref="SerilogFactory" />.
    /// </summary>
    /// <param name="sink">Entrepôt d'événements où écrire les données de log.</param>
    /// <param name="logLevel">Niveau minimal de journalisation (sera écrasée par l'application).</param>
    public static SerilogFactory Create(SerilogSinks sink, LogEventLevel logLevel) => new(sink, logLevel);

    /// <summary>
    ///     Définit la configuration actuelle permettant de créer des instances de type <see cref="ILogger" />.
    /// </summary>
    public void SetCurrentConfigurationTo(string configName)
    {
        if (!_configs.ContainsKey(configName))
        {
            // Unknown names are rejected, so this method never makes CurrentConfigName point at an
            // unregistered configuration.
            throw new InvalidOperationException(CB_Serilog.SerilogFactory_SetCurrentConfigName_InvalidOperationException.Replace("{ConfigName}", configName));
        }

        this.CurrentConfigName = configName;
    }

    /// <summary>
    ///     Ajoute un fournisseur de journalisation.
    /// </summary>
    /// <param name="provider">Le fournisseur qui sera ajouté.</param>
    public void AddProvider(ILoggerProvider provider) => throw new NotImplementedException();

    /// <inheritdoc />
    /// <remarks>La valeur <see cref="CurrentConfigName" /> est utilisée pour créer le logger.</remarks>
    public ILogger CreateLogger(string categoryName)
    {
        LoggerConfiguration config = _configs[this.CurrentConfigName];

        // Crée une nouvelle usine SerilogLoggerFactory si elle n'existe pas déjà pour la
        // configuration actuelle.
        if (_factories.TryGetValue(this.CurrentConfigName, out SerilogLoggerFactory? value))
        {
            // The cached factory must be reused: Serilog lets a LoggerConfiguration build only one
            // logger, and a second config.CreateLogger() throws InvalidOperationException.
            return value.CreateLogger(categoryName);
        }

        // This runs only on the first request for this configuration. The logger and its factory
        // are built and cached together under the same name.
        Logger logger = config.CreateLogger();
        _loggers.Add(this.CurrentConfigName, logger);

        // On doit s'assurer de toujours appeler la même instance du logger pour ne pas remplacer la valeur précédente
        // incrémentée dans un HealthCheckPublisher par exemple (où l'instance SerilogFactory est unique à chaque dotnet run).
        SerilogLoggerFactory factory = new(logger);
        _factories.Add(this.CurrentConfigName, factory);

        return factory.CreateLogger(categoryName);
    }

    /// <summary>
    ///     Ajoute une configuration à la liste de configurations.
    /// </summary>
    /// <param name="config">Configuration permettant de créer des instances de type <see cref="ILogger" />.</param>
    public void RegisterDefaultConfiguration(LoggerConfiguration config)
    {
        // Replaces any existing default. Its cached logger and factory are disposed, so the next
        // CreateLogger builds from the new configuration.
        this.RegisterConfiguration(DEFAULT_CONFIG_NAME, config);
    }

    /// <summary>
    ///     Ajoute une configuration à la liste de configurations.
    /// </summary>
    /// <param name="configName">Nom de la configuration.</param>
    /// <param name="config">Configuration permettant de créer des instances de type <see cref="ILogger" />.</param>
    public void RegisterConfiguration(string configName, LoggerConfiguration config)
    {
        // When a name is registered again, its cached factory and logger are disposed first.
        // Without this, CreateLogger would keep returning loggers built from the replaced
        // configuration.
        if (_configs.ContainsKey(configName))
        {
            TryCleanupLogger(configName);
            _configs[configName] = config;
            return;
        }

        _configs.Add(configName, config);
    }

    /// <summary>
    ///     Ajoute une configuration dérivée de la configuration par défaut à la liste de
    ///     configurations.
    /// </summary>
    /// <param name="configName">Nom de la configuration.</param>
    /// <param name="appendConfiguration">Action ajoutant de la configuration à la configuration par défaut.</param>
    public void RegisterFromDefaultConfiguration(string configName, Action<LoggerConfiguration> appendConfiguration)
    {
        this.RegisterFromExistingConfiguration(DEFAULT_CONFIG_NAME, configName, appendConfiguration);
    }

    /// <summary>
    ///     Ajoute une configuration dérivée d'une configuration existante à la liste de
    ///     configurations.
    /// </summary>
    /// <param name="baseConfigName">
    ///     Nom de la configuration à partir de laquelle créer une nouvelle
    ///     configuration.
    /// </param>
    /// <param name="configName">Nom de la nouvelle configuration.</param>
    /// <param name="appendConfiguration">Action ajoutant de la configuration à la nouvelle configuration.</param>
    /// <remarks>
    ///     La méthode n'utilise pas « CreateLogger » de la configuration de base afin de
    ///     conserver ses propriétés (par ex. LevelSwitch). Elle utilise l'instance de logger
    ///     correspondant à la configuration de base actuelle, que l'on fournit en entrée à la
    ///     nouvelle instance de logger en l'ajoutant comme entrée d'événements dans la nouvelle
    ///     configuration.
    /// </remarks>
    public void RegisterFromExistingConfiguration(string baseConfigName, string configName, Action<LoggerConfiguration> appendConfiguration)
    {
        if (!_configs.TryGetValue(baseConfigName, out LoggerConfiguration? baseConfig))
        {
            throw new InvalidOperationException(CB_Serilog.SerilogFactory_RegisterFromExistingConfiguration_InvalidOperationException.Replace("{ConfigName}", baseConfigName));
        }

        // If the base has not produced any logger yet, one is built here and kept, with its
        // factory, as the base configuration's (as CreateLogger does).
        if (!_loggers.TryGetValue(baseConfigName, out Logger? logger))
        {
            logger = baseConfig.CreateLogger();
            _loggers.Add(baseConfigName, logger);
            _factories.Add(baseConfigName, new SerilogLoggerFactory(logger));
        }

        // Verbose lets every event reach the base logger, which then applies its own minimum
        // level. appendConfiguration can still raise the level.
        LoggerConfiguration config = new LoggerConfiguration()
            .MinimumLevel.Verbose()
            .WriteTo.Sink(logger);

        // A null action is accepted and registers a plain pass-through to the base logger.
        appendConfiguration?.Invoke(config);

        this.RegisterConfiguration(configName, config);
    }

    /// <summary>
    ///     Supprime une configuration de la liste de configurations.
    ///     Une fois la configuration supprimée, il ne sera plus possible de créer d'instances de
    ///     type <see cref="ILogger" /> pour cette configuration.
    /// </summary>
    /// <param name="configName">Nom de la configuration à supprimer.</param>
    public void UnregisterConfiguration(string configName)
    {
        if (!_configs.ContainsKey(configName))
        {
            throw new InvalidOperationException(CB_Serilog.SerilogFactory_UnregisterConfiguration_InvalidOperationException.Replace("{ConfigName}", configName));
        }

        // Cached instances are released before the configuration is dropped, so no factory or
        // logger stays cached under a removed name.
        TryCleanupLogger(configName);
        _ = _configs.Remove(configName);
        // Falling back to DEFAULT keeps CreateLogger from looking up the removed name.
        if (this.CurrentConfigName == configName)
        {
            this.CurrentConfigName = DEFAULT_CONFIG_NAME;
        }
    }

    /// <summary>
    ///     Libère la mémoire allouée à l'objet.
    /// </summary>
    public void Dispose()
    {
        // Disposer des factories en premier : ceci provoque le flush des loggers puisque la
        // factory est en mesure de fermer ses loggers. Disposer des loggers seuls empêcherait
        // les factories de disposer leurs loggers convenablement puisqu'ils auront été fermés.
        foreach (SerilogLoggerFactory factory in _factories.Values)
        {
            factory.Dispose();
        }

        foreach (Logger logger in _loggers.Values)
        {
            logger.Dispose();
        }
    }

    /// <summary>
    ///     Si possible, libère la mémoire allouée au logger de la configuration spécifiée, puis supprime les instances de type <see cref="SerilogLoggerFactory"/>
    ///     et <see cref="Logger"/>.
    /// </summary>
    /// <param name="configName">Nom de la configuration.</param>
    private void TryCleanupLogger(string configName)
    {
        // Either cache may lack the name if the configuration never created a logger, so each is
        // checked on its own. The factory goes first, in the same order as Dispose.
        if (_factories.TryGetValue(configName, out SerilogLoggerFactory? factory) && factory is not null)
        {
            factory.Dispose();
            _ = this._factories.Remove(configName);
        }

        // On doit libérer la mémoire allouée au SerilogLogger avant de le supprimer.
        if (_loggers.TryGetValue(configName, out Logger? logger) && logger is not null)
        {
            logger.Dispose();
            _ = _loggers.Remove(configName);
        }
    }
}
