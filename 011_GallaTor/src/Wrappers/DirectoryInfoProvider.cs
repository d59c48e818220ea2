/*
 * Puts a System.IO.DirectoryInfo behind IDirectoryInfo so callers can swap in another
 * implementation. Each member forwards to the wrapped instance. GetFiles hands back
 * FileInfoProvider wrappers rather than raw FileInfo objects.
 */
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;

namespace GallaTor.Wrappers
{
    [ExcludeFromCodeCoverage]
    public class DirectoryInfoProvider : IDirectoryInfo
    {
        /// <summary>
        /// Set by Initialize, which the constructor calls, so every member reads a non-null
        /// instance.
        /// </summary>
        private System.IO.DirectoryInfo _dirInfo;

        public DirectoryInfoProvider(string path)
        {
            Initialize(path);
        }

        /// <summary>
        /// Calling this again points an existing provider at another path.
        /// </summary>
        public void Initialize(string path)
        {
            _dirInfo = new System.IO.DirectoryInfo(path);
        }

        public string FullName => _dirInfo.FullName;

        /// <summary>
        /// DirectoryInfo caches this value, so call Refresh after Create or after outside changes
        /// before reading it again.
        /// </summary>
        public bool Exists => _dirInfo.Exists;

        public void Create()
        {
            _dirInfo.Create();
        }

        /// <summary>
        /// Lists only the top-level files of the directory. Each one is rebuilt from its full path,
        /// and an empty directory gives an empty array.
        /// </summary>
        public IFileInfo[] GetFiles()
        {
            var retour = new List<IFileInfo>();

            foreach (var f in _dirInfo.GetFiles())
            {
                retour.Add(new FileInfoProvider(f.FullName));
            }

            return retour.ToArray();
        }

        public IFileInfo[] GetFiles(string searchPattern)
        {
            var retour = new List<IFileInfo>();

            foreach (var f in _dirInfo.GetFiles(searchPattern))
            {
                retour.Add(new FileInfoProvider(f.FullName));
            }

            return retour.ToArray();
        }

        public void Refresh()
        {
            _dirInfo.Refresh();
        }
    }
}
