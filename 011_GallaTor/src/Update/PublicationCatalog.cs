using System;
using System.Data;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Diagnostics.CodeAnalysis;

namespace GallaTor.Update
{
    /// <summary>
    /// Catalog containing all fichier publication.
    /// </summary>
    internal sealed class PublicationCatalog
    {
        /// <summary>
        /// Marker entry that stands for every file; ProcessFiles compares it with a leading dot
        /// added, because every entry passes through the same prefixing step.
        /// </summary>
        private const string ALL_EXTENSIONS_STRING = "[ALL-EXTENSIONS]";
        private const string FILE_TABLENAME = "FICHIERS";
        private const string EXT_TABLENAME = "EXTENSIONS";

        /// <summary>
        /// Set only by the file-list constructor; it stays null when the catalog was read from XML,
        /// so ProcessFiles is meant for the file-list path only.
        /// </summary>
        private readonly IEnumerable<FileInfo> _files;
        private readonly DirectoryInfo _rootDirectory;
        private readonly IEnumerable<string> _allowedExtensions;

        private readonly DirectoryInfo _publishAppDir;

        /// <summary>
        /// Shared by every catalog and built lazily on first read; the build is not locked, so two
        /// first readers at the same moment may each create a list.
        /// </summary>
        private static IEnumerable<ExtensionPublication> _allExtensions;

        /// <summary>
        /// Dictionary containing all files publications
        /// </summary>
        public FichierPublicationDictionary FilesDictionary { get; private set; } = new FichierPublicationDictionary();

        /// <summary>
        /// Handle extensions...
        /// </summary>
        private ExtensionPublicationDictionary _extDic = new ExtensionPublicationDictionary();

        /// <summary>
        /// Initializes a new instance of the <see cref="PublicationCatalog"/> class from an XML file.
        /// </summary>
        /// <param name="files">The XML file added to the catalog</param>
        /// <param name="appName">Name of the application - used as a schema name for the dataset</param>
        public PublicationCatalog(FileInfo files, string appName)
        {
            if (files is null)
                throw new ArgumentNullException(nameof(files));

            // The DataSet name is the schema name, so a file written with one appName is read back
            // with the same one.
            using (var ds = new DataSet(appName))
            {
                // Invariant culture keeps dates and sizes in the same format whatever the
                // machine's regional settings are.
                ds.Locale = CultureInfo.InvariantCulture;
                ds.ReadXml(files.FullName);

                // A table that was empty when saved is not written to the XML, so it is missing here
                // and gives no rows.
                foreach (DataRow dr in ds.Tables[FILE_TABLENAME]?.Select() ?? [])
                {
                    // Goes through Add, so two rows whose IDs differ only by case throw on the
                    // duplicate key.
                    Add(new FichierPublication(dr));
                }

                foreach (DataRow dr in ds.Tables[EXT_TABLENAME]?.Select() ?? [])
                {
                    Add(new ExtensionPublication(dr));
                }
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="PublicationCatalog"/> class from a list of files.
        /// </summary>
        /// <param name="files">List of FichierPublication</param>
        /// <param name="rootDirectory">The root directory</param>
        /// <param name="allowedExtensions">List of extension to allow</param>
        public PublicationCatalog(FileInfo[] files, DirectoryInfo rootDirectory, IEnumerable<string> allowedExtensions, DirectoryInfo publishAppDir)
        {
            // The publish directory is the only optional argument; null means no folder is left
            // out.
            _files = files ?? throw new ArgumentNullException(nameof(files));

            _rootDirectory = rootDirectory ?? throw new ArgumentNullException(nameof(rootDirectory));
            _allowedExtensions = allowedExtensions ?? throw new ArgumentNullException(nameof(allowedExtensions));
            _publishAppDir = publishAppDir;
        }

        public event EventHandler<FileProcessEventArgs> FileProcessed;

        private void OnFileProcessed(FileProcessEventArgs e)
        {
            FileProcessed?.Invoke(this, e);
        }

        /// <summary>
        /// Create a new PublicationFile from the file list
        /// </summary>
        public void ProcessFiles()
        {
            // Set when the all-extensions marker is met; every file is then taken whatever its
            // extension.
            bool bSingleHashCreated = false;

            // Loop through allowed extensions
            foreach (var ext in _allowedExtensions)
            {
                // Blank entries are skipped so they never add an empty "." extension.
                if (string.IsNullOrWhiteSpace(ext))
                    continue;

                var extension = ext;

                int idx = extension.LastIndexOf(".", StringComparison.OrdinalIgnoreCase);
                // Keeps only the last dot and what follows: "ps*.dll" gives ".dll", and "dll" with
                // no dot gives ".dll".
                extension = idx == -1 ? "." + extension : extension.Substring(idx); // because the extension given could be : "*.dll" or "ps*.dll"

                // The marker has no dot, so it arrives here as "." plus the marker.
                if (extension == "." + ALL_EXTENSIONS_STRING)
                {
                    bSingleHashCreated = true;
                    // Drops extensions added by earlier entries so the marker ends up alone, and
                    // the loop stops, ignoring any entries after it.
                    _extDic = new ExtensionPublicationDictionary();
                    Add(new ExtensionPublication(extension));
                    break;
                }

                // Avoids the duplicate-key exception from Add when two patterns share an
                // extension, such as "*.dll" and "ps*.dll".
                if(_extDic.ContainsKey(extension))
                    continue;

                // The key is kept in the case given, while FileInfo.Extension below keeps the
                // file's case, so ".DLL" does not match ".dll" unless the dictionary comparer
                // ignores case.
                Add(new ExtensionPublication(extension));
            }

            foreach (var fileInfo in _files)
            {
                bool hashCreated = false;
                var fichPub = new FichierPublication(fileInfo, _rootDirectory);
                // A substring test on the directory path: every file under the publish folder,
                // subfolders included, is left out of the catalog.
                if (_publishAppDir == null || !fileInfo.DirectoryName.Contains(_publishAppDir.FullName))
                {
                    if (bSingleHashCreated)
                    {
                        Add(fichPub);
                        hashCreated = true;
                    }
                    else if (_extDic.ContainsKey(fileInfo.Extension))
                    {
                        Add(fichPub);
                        hashCreated = true;
                    }
                }

                // Raised for every file, kept or not; hashCreated tells the listener whether the
                // file was added.
                OnFileProcessed(new FileProcessEventArgs(fichPub, hashCreated));
            }
        }

        /// <summary>
        /// Return a collection of FichierPublication
        /// </summary>
        public IEnumerable<FichierPublication> Files => FilesDictionary.Values;

        /// <summary>
        /// Return a collection of ExtensionPublication
        /// </summary>
        public IEnumerable<ExtensionPublication> Extensions => _extDic.Values;

        /// <summary>
        /// Add a file publication
        /// </summary>
        /// <param name="filePub"></param>
        public void Add(FichierPublication filePub)
        {
            if (filePub is null)
                throw new ArgumentNullException(nameof(filePub));

            // Keys are lowered so IDs differing only in case collide; a duplicate throws.
            FilesDictionary.Add(filePub.Id.ToLowerInvariant(), filePub);
        }

        /// <summary>
        /// Add an extension publication
        /// </summary>
        /// <param name="extPub"></param>
        public void Add(ExtensionPublication extPub)
        {
            if (extPub is null)
                throw new ArgumentNullException(nameof(extPub));

            // A duplicate extension throws; ProcessFiles checks for this before calling.
            _extDic.Add(extPub.Extension, extPub);
        }

        /// <summary>
        /// Build an XML file from the current PublicationCatalog
        /// </summary>
        /// <param name="dir">The destination directory.</param>
        /// <param name="appName">Name of the application - used as a schema name for the dataset</param>
        /// <returns>The complete path of the file created.</returns>
        public FileInfo BuildXmlFile(DirectoryInfo dir, string appName)
        {
            using (var ds = new DataSet(appName))
            {
                ds.Locale = CultureInfo.InvariantCulture;
                using (var dt = new DataTable(FILE_TABLENAME))
                {
                    dt.Locale = CultureInfo.InvariantCulture;
                    var cols = dt.Columns;
                    cols.Add(new DataColumn("ID", Type.GetType("System.String")));
                    cols.Add(new DataColumn("CheminRelatif", Type.GetType("System.String")));
                    cols.Add(new DataColumn("NomFichier", Type.GetType("System.String")));
                    cols.Add(new DataColumn("DateModif", Type.GetType("System.DateTime")));
                    cols.Add(new DataColumn("Taille", Type.GetType("System.Int64")));
                    cols.Add(new DataColumn("MD5Hash", Type.GetType("System.String")));
                    cols.Add(new DataColumn("ExtensionFichier", Type.GetType("System.String")));

                    // The unique constraint makes Rows.Add throw if two entries give the same ID,
                    // even though the dictionary keys were lowered.
                    dt.Columns["ID"].Unique = true;

                    foreach (var filePub in FilesDictionary.Values)
                    {
                        dt.Rows.Add(filePub.GetRow(dt));
                    }
                    // The table is disposed when the using block ends, after it has been added to
                    // the DataSet; the DataSet is written while still inside its own using block.
                    ds.Tables.Add(dt);
                }
                using (var dt = new DataTable(EXT_TABLENAME))
                {
                    dt.Locale = CultureInfo.InvariantCulture;
                    var cols = dt.Columns;
                    cols.Add(new DataColumn("Ext", Type.GetType("System.String")));

                    dt.Columns["Ext"].Unique = true;

                    foreach (var extPub in _extDic.Values)
                    {
                        dt.Rows.Add(extPub.GetRow(dt));
                    }
                    ds.Tables.Add(dt);
                }

                // The file name is appName plus ".xml", matching the DataSet name used when it is
                // read back.
                var x = new FileInfo(Path.Combine(dir.FullName, appName + ".xml"));
                // An existing file at this path is overwritten.
                ds.WriteXml(x.FullName);

                return x;
            }
        }

        /// <summary>
        /// Return a list containing the single extension that allows all files (<c>[ALL-EXTENSIONS]</c>)
        /// </summary>
        public static IEnumerable<ExtensionPublication> AllExtensions
        {
            get
            {
                // Holds the bare marker with no leading dot, unlike the entry ProcessFiles
                // creates.
                return _allExtensions ?? (_allExtensions = new List<ExtensionPublication>()
                    { new ExtensionPublication(ALL_EXTENSIONS_STRING)});
            }
        }
    }
}
