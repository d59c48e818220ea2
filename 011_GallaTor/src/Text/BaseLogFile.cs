using Microsoft.Extensions.DependencyInjection;
using System.IO.Abstractions;

namespace GallaTor.Text
{
    // Classe de base des fichiers de log, le système de fichiers étant résolu par le fournisseur de services
    public abstract class BaseLogFile(IServiceProvider serviceProvider)
    {
        // Fournisseur de services permettant de résoudre le système de fichiers
        private readonly IServiceProvider _serviceProvider = serviceProvider;

        /// <summary>
        /// Chemin d'accès complet au fichier.
        /// </summary>
        public string FileName { get; private set; } = string.Empty;

        // Indicateurs de transitions du cycle de vie du fichier
        private bool _prepared;
        /// <summary>
        /// Once the footer is written, Prepare refuses to run again, but InternalTerminate can
        /// still append another footer.
        /// </summary>
        private bool _terminated;

        // Méthodes abstraites pour les classes filles
        protected abstract void WriteLogHeader(StreamWriter writer);
        protected abstract void WriteLogFooter(StreamWriter writer, object? additionnalData);

        /// <summary>
        /// Prépare le fichier d'échange de données.
        /// </summary>
        /// <param name="relativePath">Chemin d'accès relatif à l'exécutable dans sa borne d'exécution</param>
        /// <param name="fileName">Nom du fichier - Il sera écrasé s'il existe.</param>
        /// <exception cref="InvalidOperationException"></exception>
        public void Prepare(string relativePath, string fileName)
        {
            // The file system is resolved on each call from the service provider, so the
            // registration must exist before Prepare is called.
            ArgumentException.ThrowIfNullOrWhiteSpace(relativePath, nameof(relativePath));
            ArgumentException.ThrowIfNullOrWhiteSpace(fileName, nameof(fileName));

            if (_terminated)
                throw new InvalidOperationException("La préparation du fichier ne peut plus se faire si la phase de finalisation a déja été réalisée.");

            // Remplace les séparations de chemin du format Unix (/) par le séparateur du système actif
            var fileSystem = _serviceProvider.GetRequiredService<IFileSystem>();
            // Accepts Unix-style relative paths on any system. For example, "logs/app" becomes
            // "logs\app" on Windows.
            relativePath = relativePath.Replace('/', fileSystem.Path.DirectorySeparatorChar);

            // Déclaration et création du dossier de logs - API virtualisable
            string sDossier = fileSystem.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, relativePath);
            var diLog = fileSystem.DirectoryInfo.New(sDossier);
            if (!diLog.Exists)
            {
                diLog.Create();
            }

            // Déclare le chemin de log
            string sFichier = fileSystem.Path.Combine(diLog.FullName, fileName);
            // FileMode.Create truncates any existing file, so each Prepare starts a fresh log.
            var fsLog = fileSystem.FileStream.New(sFichier, FileMode.Create);

            // Disposing the writer also closes the underlying stream, releasing the file before
            // the footer opens it again for append.
            using var swLog = new StreamWriter(fsLog);
            WriteLogHeader(swLog);
            swLog.Flush();

            FileName = sFichier;
            // Set only after the header has been written and flushed, so a failed header leaves
            // the object unprepared.
            _prepared = true;
        }

        /// <summary>
        /// Méthode interne à déclencher légèrement plus tard dans la méthode Terminate de la classe fille. Principalement pour le cas du log des traces de débugages.
        /// </summary>
        protected void InternalTerminate()
        {
            InternalTerminate(null);
        }

        /// <summary>
        /// Méthode interne à déclencher légèrement plus tard dans la méthode Terminate de la classe fille. Principalement pour le cas du log des traces de débugages.
        /// </summary>
        /// <param name="additionnalData">Données additionnelles.</param>
        protected void InternalTerminate(object? additionnalData)
        {
            if (!_prepared)
                throw new InvalidOperationException("La finalisation du fichier ne peut se faire si celui-ci n'a pas d'abord fait l'objet d'une préparation.");

            var fileSystem = _serviceProvider.GetRequiredService<IFileSystem>();
            // Ouvre le fichier courant tel que rédigé précédemment
            var sStream = fileSystem.FileStream.New(FileName, FileMode.Append);

            using var sw = new StreamWriter(sStream);
            WriteLogFooter(sw, additionnalData);
            sw.Flush();
            // Set only after the footer has been written and flushed without throwing.
            _terminated = true;
        }
    }
}
