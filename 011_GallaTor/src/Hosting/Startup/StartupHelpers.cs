using GallaTor.Logging;
using System.IO.Abstractions;
using System.Reflection;
using System.Text.Json;

using Microsoft.Extensions.Configuration;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Hosting;
using Microsoft.Extensions.Logging;

using FileSystem = System.IO.Abstractions.FileSystem;

namespace GallaTor.Hosting.Startup
{
	/// <summary>
	/// Méthodes d'extensions pour le chargement de paramètres au démarrage d'une application.
	/// </summary>
	public static class StartupHelpers
	{
		/// <summary>
		/// Les options de sérialisation jSON.
		/// </summary>
		private static readonly JsonSerializerOptions s_JsonOptions = new()
		{
			WriteIndented = true
		};

		/// <summary>
		/// Charge les fichiers de configuration.
		/// </summary>
		/// <param name="configurationBuilder">L'objet <see cref="IConfigurationBuilder" />.</param>
		/// <param name="environment">L'environnement d'hébergement.</param>
		/// <param name="loggerFactory">Une fabrique de journalisation.</param>
		public static void AddConfiguration(this IConfigurationBuilder configurationBuilder, IHostEnvironment environment, ILoggerFactory loggerFactory)
		{
			ArgumentNullException.ThrowIfNull(configurationBuilder);
			ArgumentNullException.ThrowIfNull(environment);
			ArgumentNullException.ThrowIfNull(loggerFactory);

			var logger = loggerFactory.CreateLogger("AddConfiguration");
			// Passing false skips every secrets source, including user secrets in Development.
			InternalAddConfiguration(configurationBuilder, environment, logger, false);
		}

		/// <summary>
		/// Charge les fichiers de configuration <b>avec le fichier secret</b>.
		/// </summary>
		/// <inheritdoc cref="AddConfiguration(IConfigurationBuilder, IHostEnvironment, ILoggerFactory)"/>
		public static void AddConfigurationWithSecrets(this IConfigurationBuilder configurationBuilder, IHostEnvironment environment, ILoggerFactory loggerFactory)
		{
			ArgumentNullException.ThrowIfNull(configurationBuilder);
			ArgumentNullException.ThrowIfNull(environment);
			ArgumentNullException.ThrowIfNull(loggerFactory);

			var logger = loggerFactory.CreateLogger("AddConfigurationWithSecrets");
			InternalAddConfiguration(configurationBuilder, environment, logger, true);
		}

		/// <summary>
		/// Ajoute les services d'injection de dépendances de fichiers.
		/// </summary>
		/// <inheritdoc cref="SetupServices.RegisterAppServices(IServiceCollection, ILoggerFactory, string[])"/>
		public static void AddFileSystem(this IServiceCollection services)
		{
			ArgumentNullException.ThrowIfNull(services);

			_ = services.AddTransient<System.IO.Abstractions.IFileSystem, FileSystem>();
			_ = services.AddTransient<System.IO.Abstractions.IDirectory, DirectoryWrapper>();
			// The factory delegates to the registered IFileSystem, so IFileInfoFactory follows
			// whatever IFileSystem implementation is registered.
			_ = services.AddTransient(provider => provider.GetRequiredService<System.IO.Abstractions.IFileSystem>().FileInfo);
		}

		/// <summary>
		/// Mappage d'une section jSON dans un objet.
		/// </summary>
		/// <typeparam name="TSettings">Le type dérivant de <see cref="IApplicationSettings" />.</typeparam>
		/// <param name="services">L'injection de dépendances.</param>
		/// <param name="config">la configuration.</param>
		/// <param name="sectionName">Le nom de la section à mapper.</param>
		/// <param name="loggerFactory">Une fabrique de journalisation.</param>
		public static void MapSectionToSettings<TSettings>(this IServiceCollection services, IConfigurationRoot config, string sectionName, ILoggerFactory loggerFactory)
			where TSettings : class, IApplicationSettings
		{
			ArgumentNullException.ThrowIfNull(services);
			ArgumentNullException.ThrowIfNull(config);
			if (string.IsNullOrEmpty(sectionName))
			{
				throw new ArgumentNullException(nameof(sectionName));
			}

			ArgumentNullException.ThrowIfNull(loggerFactory);

			var logger = loggerFactory.CreateLogger(nameof(MapSectionToSettings));

			var type = typeof(TSettings);
			if (logger.IsEnabled(LogLevel.Information))
			{
				logger.LogInformation("Configuration Mapping : Map <{TypeName}> to '{SectionName}' configuration section", type, sectionName);
			}

			// GetSection never returns null, so an absent section binds as empty and does not
			// throw.
			var section = config.GetSection(sectionName) ?? throw new InvalidOperationException($"La section '{sectionName}' est introuvable dans la configuration actuelle.");

			// The binding is deferred to options resolution. The Get call below serves only for
			// logging the current values.
			_ = services.Configure<TSettings>(section);

			if (logger.IsEnabled(LogLevel.Debug))
			{
				// Get returns null when the section has no values, which yields the "NULL" log.
				var element = ConfigurationBinder.Get<TSettings>(section);
				if (element == null)
				{
					logger.LogDebug("{TypeName} => NULL", type);
				}
				else
				{
					logger.LogDebug("{TypeName} => {JsonContent}", type, LoggingHelper.ConvertToJsonForLog(logger, element, s_JsonOptions));
				}
			}
		}

		/// <summary>
		/// Charge les fichiers de configuration.
		/// </summary>
		/// <inheritdoc cref="AddConfiguration(IConfigurationBuilder, IHostEnvironment, ILoggerFactory)"/>
		/// <param name="logger">L'objet de journalisation.</param>
		/// <param name="withSecrets">Avec le fichier de secrets ?</param>
		private static void InternalAddConfiguration(IConfigurationBuilder configurationBuilder, IHostEnvironment environment
			, ILogger logger, bool withSecrets)
		{
			// Log appli
			_ = FastLogger.LogInformation(logger, " Begin loading Configuration");

			if (logger.IsEnabled(LogLevel.Information))
			{
				logger.LogInformation("  Environment : {EnvironmentName}", environment.EnvironmentName);
			}

			// This comparison is ordinal and case-sensitive, while IsDevelopment() below ignores
			// case. With "development", secrets come from user secrets, but the debug dump is
			// skipped.
			var isDevelopment = environment.EnvironmentName == "Development";

			// Chargement des fichiers Json
			_ = configurationBuilder.SetBasePath(environment.ContentRootPath)
							.AddJsonFile("appsettings.json", true, true)
							.AddJsonFile($"appsettings.{environment.EnvironmentName}.json", true);

			// Chargement des secrets :
			// - Sur postes de développement, on utilise les secrets utilisateur
			// - Sur les autres postes (serveur et dev), on utilise le fichier chiffré
			if (withSecrets)
			{
				// Sur le poste de développeur, on utilise les secrets .NET
				if (environment.IsDevelopment())
				{
					_ = configurationBuilder.AddUserSecrets(Assembly.GetEntryAssembly(), true);
				}
				else
				{
					// Attend le déchiffrage de secrets.json
					var fileSystem = new FileSystem();
					// After 60 attempts of 1 second the wait stops, and the missing file fails at Build
					// instead of blocking startup forever.
					var i = 0;
					var secretFile = fileSystem.FileInfo.New(fileSystem.Path.Combine(environment.ContentRootPath, "secrets.json"));
					do
					{
						i++;
						if (logger.IsEnabled(LogLevel.Information))
						{
							logger.LogInformation("  Configuration : Waiting for secrets.json (Attempt #{Attempt})", i);
						}

						Thread.Sleep(1000);
						// Refresh is required because FileInfo caches Exists. Without it, the loop
						// would never see the file appear.
						secretFile.Refresh();
					} while (!secretFile.Exists && i < 60);

					_ = FastLogger.LogInformation(logger, "  Configuration : Found secrets.json");
					// The second pause gives the file time to finish being written before it is
					// read.
					Thread.Sleep(1000);

					// Here secrets.json is required and not reloaded, so a missing or unreadable
					// file fails at Build.
					_ = configurationBuilder.AddJsonFile("secrets.json", false, false);
				}
			}

			_ = configurationBuilder.AddEnvironmentVariables();

			// Build is called only to log the debug view. The builder itself is returned to the
			// caller unchanged.
			var config = configurationBuilder.Build();
			if (isDevelopment && logger.IsEnabled(LogLevel.Debug))
			{
				logger.LogDebug("Configuration courante :\n{GetDebugView}", config.GetDebugView());
			}

			_ = FastLogger.LogInformation(logger, " Finished loading Configuration");
		}
	}
}
