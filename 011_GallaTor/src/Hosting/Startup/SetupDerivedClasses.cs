using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using GallaTor.Common;
using GallaTor.Extensions;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.DependencyInjection.Extensions;
using Microsoft.Extensions.Logging;

namespace GallaTor.Hosting.Startup;

/// <summary>
/// This type is used for easy configuration of the application.
/// </summary>
public static class SetupDerivedClasses
{
    /// <summary>
    /// Search for derived classes of a base type in the Assemblies that have been
    /// loaded in this AppDomain and register them into the IServiceCollection provided.
    /// </summary>
    /// <typeparam name="TBaseType">Base type that will be used for serching derived classes.</typeparam>
    /// <param name="services">ServiceCollection that will register the derived classes.</param>
    /// <param name="loggerFactory">ILoggerFactory used for logging informations.</param>
    /// <param name="mode">Desired lifetime for the services in the ISerivceCollection.</param>
    /// <param name="onlySealedClasses">When true, only sealed classes are registered.</param>
    /// <param name="assemblyNameFilters">Used to filter the Assemblies file names to load.</param>
    /// <returns>The same IServiceCollection that was passed.</returns>
    /// <exception cref="ArgumentException">Thrown when the registration mode is not supported.</exception>
    public static IServiceCollection RegisterDerivedClassesFrom<TBaseType>(
        this IServiceCollection services,
        ILoggerFactory loggerFactory,
        DIRegisterMode mode,
        bool onlySealedClasses,
        params string[] assemblyNameFilters)
    {
        // Both arguments are checked before any filter handling or logging.
        ArgumentNullException.ThrowIfNull(services, nameof(services));
        ArgumentNullException.ThrowIfNull(loggerFactory);

        //Allow for all assemblies in the directory
        if (assemblyNameFilters.Length == 0)
        {
            // With no filter given, the single pattern *.* takes every assembly file in the
            // directory.
            assemblyNameFilters = [.. assemblyNameFilters, "*.*"];
        }

        var logger = loggerFactory.CreateLogger("RegisterDerivedClassesFrom");
        string logTitle = $"Classes dérivées de <{typeof(TBaseType).Name}> => ";
        if (logger.IsEnabled(LogLevel.Information))
        {
            logger.LogInformation(logTitle +
                "Recherche des classes dérivées dans les assembly nommés '{AssemblyNameFilter}' (" +
                "Options : mode = {Mode}, onlySealedClasses = {OnlySealedClasses})",
                string.Join(",", assemblyNameFilters),
                mode,
                onlySealedClasses);
        }

        //get assemblies in the directory of the calling assembly
        var callingAssembly = Assembly.GetCallingAssembly();
        // The search is done in the directory of the assembly that calls this method, not in the
        // directory of this library.
        var assemblies = callingAssembly.GetSameDirectoryAssemblies(assemblyNameFilters);

        if (logger.IsEnabled(LogLevel.Debug))
        {
            logger.LogDebug(logTitle + "{Count} assembly trouvés", assemblies.Count());
        }

        // The list stays empty when no assembly is found, which leads to the warning below.
        var derivedClasses = new List<Type>();
        if (assemblies.Any())
        {
            derivedClasses = InnerRegisterDerivedClassesFrom<TBaseType>(services, assemblies,
                logger, logTitle, derivedClasses, mode, onlySealedClasses);
        }

        if (derivedClasses.Count == 0)
        {
            logger.LogWarning(logTitle + "Aucune classe dérivée n'a été enregistrée dans l'injection de dépendance.");
        }
        else if (logger.IsEnabled(LogLevel.Information))
        {
            logger.LogInformation(logTitle + "{Count} classes dérivées ont été enregistrées dans l'injection de dépendances.",
                derivedClasses.Count);
        }

        return services;
    }

    private static List<Type> InnerRegisterDerivedClassesFrom<TBaseType>(
        IServiceCollection services,
        IEnumerable<Assembly> assemblies,
        ILogger logger,
        string logTitle,
        List<Type> derivedClasses,
        DIRegisterMode mode,
        bool onlySealedClasses)
    {
        foreach (Assembly assembly in assemblies)
        {
            var count = 0;

            if (logger.IsEnabled(LogLevel.Debug))
            {
                logger.LogDebug(logTitle + "Recherche des classes dérivées dans l'assembly '{AssName}'.",
                    assembly.GetCompactName());
            }

            IEnumerable<Type> types = assembly.DiscoverClasses<TBaseType>();
            foreach (Type item in types)
            {
                // Classes that are skipped because they are not sealed are neither counted nor
                // listed.
                if (RegisterItem(services, item, mode, onlySealedClasses))
                {
                    if (logger.IsEnabled(LogLevel.Trace))
                    {
                        logger.LogTrace(logTitle + "Registred '{ItemName}' in assembly '{AssName}' (" +
                        "Namespace : {Namespace})", item.Name, assembly.GetCompactName(), item.Namespace);
                    }
                    derivedClasses.Add(item);
                    count++;
                }
            }

            if (logger.IsEnabled(LogLevel.Debug))
            {
                if (count == 0)
                {
                    logger.LogDebug(logTitle + "Aucune classe dérivée n'a été trouvée dans l'assembly '{AssName}'.",
                        assembly.GetCompactName());
                }
                else
                {
                    logger.LogDebug(logTitle + "{Count} classes dérivées ont été chargées depuis l'assembly '{AssName}'.",
                        count, assembly.GetCompactName());
                }
            }
        }

        return derivedClasses;
    }

    private static bool RegisterItem(IServiceCollection services, Type item,
        DIRegisterMode mode, bool onlySealedClasses)
    {
        // Abstract classes cannot be instantiated by the container, so they are never registered.
        // The non-short-circuit & evaluates both operands, which gives the same result as && here.
        if (item.IsAbstract || (onlySealedClasses & !item.IsSealed))
        {
            return false;
        }

        switch (mode)
        {
            case DIRegisterMode.Singleton:
                // TryAdd leaves an existing registration for the same type in place, so earlier
                // registrations win and a type found twice is registered only once.
                services.TryAddSingleton(item);
                break;
            case DIRegisterMode.Scoped:
                services.TryAddScoped(item);
                break;
            case DIRegisterMode.Transient:
                services.TryAddTransient(item);
                break;
            // An unknown mode throws, even after other types have already been registered.
            default:
                throw new ArgumentException("Le mode " + Enum.GetName(mode) +
                    " n'est pas prise en charge pour l'injection de dépendances.");
        }

        return true;
    }
}
