using System;
using Serilog;
using Serilog.Configuration;
using Serilog.Events;

namespace GallaTor.Logging.Serilog;

/// <summary>
/// Extensions de filtrage pour la configuration Serilog.
/// </summary>
public static class SerilogFilterExtensions
{
    /// <summary>
    /// Exclut des logs tous les événements dont le contexte source est le type <typeparamref name="T"/>.
    /// </summary>
    /// <typeparam name="T">Type dont les logs doivent être exclus.</typeparam>
    /// <param name="configuration">Configuration de filtrage à compléter.</param>
    public static LoggerConfiguration ExcludeLoggerOfType<T>(this LoggerFilterConfiguration configuration)
    {
        Type typeToExclude = typeof(T);
        // Events with no SourceContext property are always kept.
        return configuration.ByExcluding(logEvent =>
        {
            logEvent.Properties.TryGetValue("SourceContext", out LogEventPropertyValue? sourceContextValue);
            if (sourceContextValue == null)
            {
                return false;
            }

            // The scalar value renders with surrounding quotes, which are removed before comparing
            // with the full type name.
            string sourceContext = sourceContextValue.ToString();
            sourceContext = sourceContext.Replace("\"", string.Empty);
            // The comparison is exact and case sensitive, so loggers of nested or generic types
            // are excluded only if their category matches FullName.
            return sourceContext == typeToExclude.FullName;
        });
    }
}
