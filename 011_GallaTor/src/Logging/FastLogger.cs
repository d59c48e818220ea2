using System;
using Microsoft.Extensions.Logging;

namespace GallaTor.Logging;

/// <summary>
/// Écriture de messages fixes dans les logs au moyen de délégués précompilés (LoggerMessage).
/// </summary>
public static class FastLogger
{
    private static readonly Action<ILogger, string, Exception?> s_information =
        LoggerMessage.Define<string>(LogLevel.Information, new EventId(0), "{Message}");

    /// <summary>
    /// Écrit le message au niveau Information.
    /// </summary>
    /// <returns>True si le message a été écrit (niveau actif), sinon false.</returns>
    public static bool LogInformation(ILogger logger, string message)
    {
        if (!logger.IsEnabled(LogLevel.Information))
        {
            return false;
        }

        s_information(logger, message, null);
        return true;
    }
}
