using System.Text.Json;
using Microsoft.Extensions.Logging;

namespace GallaTor.Logging;

/// <summary>
/// Méthodes utilitaires pour écrire des objets dans les logs de manière sécurisée.
/// </summary>
public static class LoggingHelper
{
    /// <summary>
    /// Convertit un objet en json dans lequel les propriétés ayant l'attribut
    /// <see cref="HideInLogAttribute"/> sont masquées.
    /// </summary>
    /// <param name="logger">Loggueur optionnel pour les propriétés qui n'ont pas pu être analysées.</param>
    /// <param name="obj">Objet à convertir.</param>
    public static string ConvertToJsonForLog(ILogger? logger, object? obj)
    {
        // Uses no serializer options, so the output is compact and property names are not changed
        // by a naming policy.
        return ConvertToJsonForLog(logger, obj, null);
    }

    /// <summary>
    /// Convertit un objet en json dans lequel les propriétés ayant l'attribut
    /// <see cref="HideInLogAttribute"/> sont masquées.
    /// </summary>
    /// <param name="logger">Loggueur optionnel pour les propriétés qui n'ont pas pu être analysées.</param>
    /// <param name="obj">Objet à convertir.</param>
    /// <param name="options">Options à utiliser pour la serialisation en json.</param>
    public static string ConvertToJsonForLog(ILogger? logger, object? obj, JsonSerializerOptions? options)
    {
        // Throws ArgumentException for a string or a value type, and returns the text null for a
        // null object.
        return HideSecretsHelper.HideToJson(logger, obj, options);
    }
}
