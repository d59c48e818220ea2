#if NET10_0 || NET48
using Microsoft.Extensions.Hosting;
using Microsoft.Extensions.Logging;

namespace GallaTor.Hosting;

/// <summary>
/// Builds an <see cref="IHost"/> instance and provides a fully constructed
/// <see cref="IServiceCollection">service collection</see> and an
/// <see cref="ILoggerFactory">Logger Factory</see>.
/// </summary>
public sealed class LoggedHostApplicationBuilder : ILoggedApplicationBuilder<HostApplicationBuilder, ILoggerFactory>
{
    /// <summary>
    /// Associe le builder d'application à la fabrique de journalisation utilisée pendant sa configuration.
    /// </summary>
    public LoggedHostApplicationBuilder(HostApplicationBuilder applicationBuilder, ILoggerFactory loggerFactory)
    {
        ApplicationBuilder = applicationBuilder;
        LoggerFactory = loggerFactory;
    }

    /// <summary>
    /// Gets the <see cref="HostApplicationBuilder"/> instance.
    /// </summary>
    public HostApplicationBuilder ApplicationBuilder { get; private set; }

    /// <summary>
    /// Gets the <see cref="ILoggerFactory"/> instance.
    /// </summary>
    public ILoggerFactory LoggerFactory { get; private set; }
}
#endif
