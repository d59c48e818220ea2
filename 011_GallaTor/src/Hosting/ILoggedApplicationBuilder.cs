using Microsoft.Extensions.Logging;

using Serilog;

namespace GallaTor.Hosting
{
    /// <summary>
    /// Interface d'un builder d'application et sa factory de log
    /// </summary>
    public interface ILoggedApplicationBuilder<TBuilder, TLogFactory> where TBuilder : class
                                                                       where TLogFactory : class, ILoggerFactory
    {
        /// <summary>
        /// Le builder (quel qu'il soit)
        /// </summary>
        public TBuilder ApplicationBuilder { get; }

        /// <summary>
        /// La factory de logging
        /// </summary>
        public TLogFactory LoggerFactory { get; }
    }
}
