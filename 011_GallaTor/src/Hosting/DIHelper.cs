using System;
using Microsoft.Extensions.DependencyInjection;

namespace GallaTor.Hosting;

/// <summary>
/// Ce type expose des méthodes utilitaires pour l'injection de dépendance.
/// </summary>
public static class DIHelper
{
    /// <summary>
    /// Retourne un IServiceProvider qui n'effectue aucun enregistrement et sur lequel
    /// aucune tentative de résolution ne pourra se faire.
    /// </summary>
    public static IServiceProvider GetEmptyServiceProvider()
    {
        // Every call builds a new provider from an empty collection, so nothing can be resolved
        // from it.
        var emptyServices = new ServiceCollection();
        return emptyServices.BuildServiceProvider();
    }
}
