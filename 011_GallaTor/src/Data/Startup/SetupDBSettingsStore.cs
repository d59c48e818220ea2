using Microsoft.Extensions.DependencyInjection;

namespace GallaTor.Data.Startup;

/// <summary>
/// Setup de la DLL GallaTor.Core
/// </summary>
public static class SetupDBSettingsStore
{
    /// <summary>
    /// Enregistre les classes nécessaires au fonctionnement des classes comprises dans la DLL.
    /// </summary>
    /// <param name="services">Collection de services pour l'injection de classes</param>
    public static IServiceCollection RegisterDBSettingsStore(this IServiceCollection services)
    {
        _ = services.AddSingleton<IDbSettingsStore, DBSettingsStore>();
        return services;
    }
}
