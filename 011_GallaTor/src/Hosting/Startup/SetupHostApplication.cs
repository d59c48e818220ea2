using System;
using System.IO.Abstractions;
using GallaTor.Serilog;
using GallaTor.Serilog.Startup;
using GallaTor.Startup;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Hosting;
using Microsoft.Extensions.Logging;
using Serilog;
using Serilog.Events;

namespace GallaTor.Hosting.Startup;

/// <summary>
/// This type is used for easy configuration of the application.
/// </summary>
public static class SetupHostApplication
{
    /// <summary>
    /// Setup and prepare minimal services to run a complete application configuration.
    /// </summary>
    /// <param name="builder">The host application builder to configure.</param>
    /// <param name="loggerFactory">The logger factory used during the setup.</param>
    /// <param name="withSecrets">When true, the user secrets are added to the configuration.</param>
    public static LoggedHostApplicationBuilder Setup(this HostApplicationBuilder builder, ILoggerFactory loggerFactory, bool withSecrets)
    {
        ArgumentNullException.ThrowIfNull(builder, nameof(builder));
        ArgumentNullException.ThrowIfNull(loggerFactory, nameof(loggerFactory));

        var logger = loggerFactory.CreateLogger("Setup");
        logger.LogInformation("Begin Setting Up Application");

        // User secrets are added only when the caller asks for them.
        if (withSecrets)
        {
            builder.Configuration.AddConfigurationWithSecrets(builder.Environment, loggerFactory);
        }
        else
        {
            builder.Configuration.AddConfiguration(builder.Environment, loggerFactory);
        }

        logger.LogInformation("Adding FileSystem for running machine");
        // The file system abstraction is registered for the machine running the application.
        builder.Services.AddFileSystem();

        logger.LogInformation("Finished Setting Up Application");

        // The returned builder keeps both the host builder and the logger factory for the
        // following setup steps.
        return new LoggedHostApplicationBuilder(builder, loggerFactory);
    }

    /// <summary>
    /// Setup and prepare minimal logging services to run a complete application configuration.
    /// </summary>
    /// <param name="builder">The builder to configure.</param>
    /// <param name="additionnalLoggerConfiguration">Optional additional logger configuration.</param>
    public static LoggedHostApplicationBuilder AddSerilog(
        this LoggedHostApplicationBuilder builder,
        Action<LoggerConfiguration, SerilogSinks, LogEventLevel>? additionnalLoggerConfiguration = default)
    {
        ArgumentNullException.ThrowIfNull(builder, nameof(builder));

        var hostbuilder = builder.ApplicationBuilder;
        // The cast requires that the logger factory given to Setup is a SerilogFactory; any other
        // factory throws an InvalidCastException here.
        SerilogStartupHelpers.SetupSerilog((SerilogFactory)builder.LoggerFactory, hostbuilder.Services,
            hostbuilder.Configuration,
            (configuration, defaultSink, minLevel) =>
            {
                // The additional configuration is optional and is skipped when it is null.
                additionnalLoggerConfiguration?.Invoke(configuration, defaultSink, minLevel);
            });

        return builder;
    }

    /// <summary>
    /// Setup and prepare minimal host services to run a complete application configuration.
    /// </summary>
    /// <param name="builder">The builder to configure.</param>
    /// <param name="section">The configuration section mapped to the settings.</param>
    public static LoggedHostApplicationBuilder MapSettings<TSettings>(this LoggedHostApplicationBuilder builder, string section)
        where TSettings : class, IApplicationSettings
    {
        ArgumentNullException.ThrowIfNull(builder, nameof(builder));
        // A null section name throws before anything is registered.
        ArgumentNullException.ThrowIfNull(section, nameof(section));

        var hostbuilder = builder.ApplicationBuilder;
        hostbuilder.Services.MapSectionToSettings<TSettings>(hostbuilder.Configuration, section,
            builder.LoggerFactory);
        return builder;
    }

    /// <summary>
    /// Setup and prepare minimal host services to run a complete application configuration.
    /// </summary>
    /// <param name="builder">The builder to configure.</param>
    /// <param name="registerServices">The action that registers the services.</param>
    public static LoggedHostApplicationBuilder RegisterServices(
        this LoggedHostApplicationBuilder builder,
        Action<LoggedHostApplicationBuilder> registerServices)
    {
        ArgumentNullException.ThrowIfNull(builder, nameof(builder));
        ArgumentNullException.ThrowIfNull(registerServices, nameof(registerServices));

        var logger = builder.LoggerFactory.CreateLogger("RegisterServices");

        // The services registered by the callback are counted as the difference in collection
        // size, so removed registrations lower this number.
        int initialCount = builder.ApplicationBuilder.Services.Count;

        logger.LogInformation("Begin Setting Up Services");

        // registerServices has already been checked for null above, so this test is always true.
        if (registerServices != null)
        {
            registerServices(builder);
        }

        int finalCount = builder.ApplicationBuilder.Services.Count;
        if (logger.IsEnabled(LogLevel.Information))
        {
            logger.LogInformation("Finished Setting Up Services : {Nb} services were added.",
                finalCount - initialCount);

        }

        return builder;
    }

    /// <summary>
    /// Builds an <see cref="IHost"/> instance with the provided <see cref="IServiceCollection"/>.
    /// </summary>
    /// <param name="builder">The builder to build.</param>
    public static IHost Build(this LoggedHostApplicationBuilder builder)
    {
        ArgumentNullException.ThrowIfNull(builder, nameof(builder));

        var loggerFactory = builder.LoggerFactory;
        var logger = loggerFactory.CreateLogger("Build");
        logger.LogInformation("Building Application");

        // The host is built from the wrapped builder, so nothing can be added to its services
        // after this call.
        return builder.ApplicationBuilder.Build();
    }
}
