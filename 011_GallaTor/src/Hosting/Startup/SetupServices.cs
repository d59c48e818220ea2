using GallaTor.Extensions;
using System.Reflection;

using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Logging;

namespace GallaTor.Hosting.Startup
{
	/// <summary>
	/// Méthodes d'extension qui chargent automatiquement les services d'applications.
	/// </summary>
	public static class SetupServices
	{
		/// <summary>
		/// Charge automatiquement les services d'applications depuis les assemblys dynamiques
		/// dont le nom est similaire à celui passé en paramètre.
		/// </summary>
		/// <param name="services">L'objet <see cref="IServiceCollection" /> d'injection des dépendances.</param>
		/// <param name="loggerFactory">Une fabrique de journalisation.</param>
		/// <param name="assemblyNameFilters">Une liste optionnelle de filtres pour les noms d'assembly à charger. S'il n'y
		/// a pas de paramètre, charge tous les services d'application de l'ensemble des assembly.</param>
		/// <returns>L'objet <see cref="IServiceCollection" /> donné en paramètre.</returns>
		public static IServiceCollection RegisterAppServices(this IServiceCollection services, ILoggerFactory loggerFactory, params string[] assemblyNameFilters)
		{
			if (services == null)
			{
				throw new ArgumentNullException(nameof(services));
			}

			if (loggerFactory == null)
			{
				throw new ArgumentNullException(nameof(loggerFactory));
			}

			// An empty filter list becomes a single "*.*", so calling with no filters scans every
			// file in the directory.
			if (assemblyNameFilters.Length == 0)
			{
				assemblyNameFilters = [.. assemblyNameFilters, "*.*"];
			}

			var logger = loggerFactory.CreateLogger("RegisterAppServices");

			if (logger.IsEnabled(LogLevel.Information))
			{
				logger.LogInformation("AppServices => Recherche des services d'application dans les assembly nommés '{AssemblyNameFilter}'", string.Join(",", assemblyNameFilters));
			}

			// Assembly.GetCallingAssembly resolves to the assembly that called this method, so the
			// scanned directory is that caller's directory. If this method is inlined or called
			// through a wrapper, a different directory may be scanned.
			var assemblies = Assembly.GetCallingAssembly().GetSameDirectoryAssemblies(assemblyNameFilters);

			if (logger.IsEnabled(LogLevel.Debug))
			{
				// Count() enumerates the assembly sequence a second time. Any() below does so once
				// more.
				logger.LogDebug("AppServices => {Count} assembly trouvés", assemblies.Count());
			}

			var count = 0;
			// When no assembly is found, count stays at 0, and the warning below is still logged.
			if (assemblies.Any())
			{
				count = RegisterServices(assemblies, services, logger);
			}

			// A zero count logs a warning at any enabled level. The non-zero summary is logged
			// only when Information is enabled.
			if (count == 0)
			{
				logger.LogWarning("AppServices => Aucun service d'application n'a été enregistré dans l'injection de dépendances.");
			}
			else if (logger.IsEnabled(LogLevel.Information))
			{
				logger.LogInformation("AppServices => {Count} services d'application ont été enregistrés dans l'injection de dépendances'.", count);
			}

			return services;
		}

		/// <summary>
		/// Recherche les classes des types <see cref="ITransientAppService" />, <see cref="IScopedAppService" /> et
		/// <see cref="ISingletonAppService" /> pour les ajouter dans <see cref="IServiceCollection" />.
		/// </summary>
		/// <param name="assemblies">Une liste d'assembly.</param>
		/// <param name="services">L'objet <see cref="IServiceCollection" /> où sont stockés les services.</param>
		/// <param name="logger">But de journalisation.</param>
		/// <returns>Le nombre de services chargés.</returns>
		/// <inheritdoc cref="RegisterAppServices(IServiceCollection, ILoggerFactory, string[])" />
		private static int RegisterServices(IEnumerable<Assembly> assemblies, IServiceCollection services, ILogger logger)
		{
			// Returns the total of registered services across all assemblies. An assembly that
			// contributes none adds nothing and only logs at Debug level.
			var count = 0;

			foreach (var assembly in assemblies)
			{
				var countBis = 0;

				if (logger.IsEnabled(LogLevel.Debug))
				{
					logger.LogDebug("AppServices => Recherche des services d'application dans l'assembly '{AssName}'.", assembly.GetCompactName());
				}

				// The three lifetimes are scanned independently. A sealed class that implements
				// two of the marker interfaces is registered once per lifetime, and counted once
				// for each.
				countBis += RegisterTransientServices(assembly, services, logger);
				countBis += RegisterScopedServices(assembly, services, logger);
				countBis += RegisterSingletonServices(assembly, services, logger);

				if (countBis == 0)
				{
					if (logger.IsEnabled(LogLevel.Debug))
					{
						logger.LogDebug("AppServices => Aucun service d'application n'a été trouvé dans l'assembly '{AssName}'.", assembly.GetCompactName());
					}
				}
				else
				{
					if (logger.IsEnabled(LogLevel.Debug))
					{
						logger.LogDebug("AppServices => {Count} services d'application ont été chargés depuis l'assembly '{AssName}'.", countBis, assembly.GetCompactName());
					}

					count += countBis;
				}
			}

			return count;
		}

		/// <summary>
		/// Recherche les classes des types <see cref="ITransientAppService" /> dans l'assembly donné en paramètre
		/// pour les ajouter dans <see cref="IServiceCollection" />.
		/// </summary>
		/// <param name="assembly">Une instance d'assembly.</param>
		/// <param name="services">L'objet <see cref="IServiceCollection" /> où sont stockés les services.</param>
		/// <param name="logger">But de journalisation.</param>
		/// <returns>Le nombre de services chargés.</returns>
		/// <inheritdoc cref="RegisterAppServices(IServiceCollection, ILoggerFactory, string[])" />
		private static int RegisterTransientServices(Assembly assembly, IServiceCollection services, ILogger logger)
		{
			var count = 0;

			// DiscoverClasses calls GetTypes, which throws ReflectionTypeLoadException if any type
			// in the assembly cannot be loaded. That exception aborts the whole registration.
			var types = assembly.DiscoverClasses<ITransientAppService>();

			foreach (var type in types)
			{
				// Only sealed classes are registered. Abstract and non-sealed classes that
				// implement the marker are skipped silently and are not counted.
				if (type.IsSealed)
				{
					// The class is registered as its own service type, so consumers must resolve
					// the concrete class, not the marker interface.
					services.AddTransient(type);

					if (logger.IsEnabled(LogLevel.Trace))
					{
						logger.LogTrace("AppServices => Registred transient service '{Service}' in assembly '{AssName}' (Namespace : {Namespace})", type.Name, assembly.GetCompactName(), type.Namespace);
					}

					count++;
				}
			}

			return count;
		}

		/// <summary>
		/// Recherche les classes des types <see cref="IScopedAppService" /> dans l'assembly donné en paramètre
		/// pour les ajouter dans <see cref="IServiceCollection" />.
		/// </summary>
		/// <param name="assembly">Une instance d'assembly.</param>
		/// <param name="services">L'objet <see cref="IServiceCollection" /> où sont stockés les services.</param>
		/// <param name="logger">But de journalisation.</param>
		/// <returns>Le nombre de services chargés.</returns>
		/// <inheritdoc cref="RegisterAppServices(IServiceCollection, ILoggerFactory, string[])" />
		private static int RegisterScopedServices(Assembly assembly, IServiceCollection services, ILogger logger)
		{
			var count = 0;

			var types = assembly.DiscoverClasses<IScopedAppService>();
			foreach (var type in types)
			{
				// The sealed-only rule is the same as for transient services. Non-sealed
				// implementations are ignored.
				if (type.IsSealed)
				{
					services.AddScoped(type);

					if (logger.IsEnabled(LogLevel.Trace))
					{
						logger.LogTrace("AppServices => Registred scoped service '{Service}' in assembly '{AssName}' (Namespace : {Namespace})", type.Name, assembly.GetCompactName(), type.Namespace);
					}

					count++;
				}
			}

			return count;
		}

		/// <summary>
		/// Recherche les classes des types <see cref="ISingletonAppService" /> dans l'assembly donné en paramètre
		/// pour les ajouter dans <see cref="IServiceCollection" />.
		/// </summary>
		/// <param name="assembly">Une instance d'assembly.</param>
		/// <param name="services">L'objet <see cref="IServiceCollection" /> où sont stockés les services.</param>
		/// <param name="logger">But de journalisation.</param>
		/// <returns>Le nombre de services chargés.</returns>
		/// <inheritdoc cref="RegisterAppServices(IServiceCollection, ILoggerFactory, string[])" />
		private static int RegisterSingletonServices(Assembly assembly, IServiceCollection services, ILogger logger)
		{
			var count = 0;

			var types = assembly.DiscoverClasses<ISingletonAppService>();
			foreach (var type in types)
			{
				// The sealed-only rule is the same as for transient services. Non-sealed
				// implementations are ignored.
				if (type.IsSealed)
				{
					// AddSingleton adds a new descriptor on every call, so running
					// RegisterAppServices twice over the same assemblies duplicates the singleton
					// registrations.
					services.AddSingleton(type);

					if (logger.IsEnabled(LogLevel.Trace))
					{
						logger.LogTrace("AppServices => Registred singleton service '{Service}' in assembly '{AssName}' (Namespace : {Namespace})", type.Name, assembly.GetCompactName(), type.Namespace);
					}

					count++;
				}
			}

			return count;
		}
	}
}
