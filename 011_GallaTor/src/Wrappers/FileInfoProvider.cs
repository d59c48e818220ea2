/*
 * Puts a System.IO.FileInfo behind IFileInfo. Each member forwards to the instance that Initialize
 * creates, and the constructor calls Initialize first.
 */
using System;
using System.Diagnostics.CodeAnalysis;

namespace GallaTor.Wrappers
{
    [ExcludeFromCodeCoverage]
    public sealed class FileInfoProvider : IFileInfo
    {
        private System.IO.FileInfo _fInfo;

        public FileInfoProvider(string filename)
        {
            Initialize(filename);
        }

        public string FullName => _fInfo.FullName;

        public string Name => _fInfo.Name;

        public DateTime CreationTime => _fInfo.CreationTime;

        public DateTime LastWriteTime => _fInfo.LastWriteTime;

        public string Extension => _fInfo.Extension;

        public bool Exists => _fInfo.Exists;

        /// <summary>
        /// This overload throws if the destination already exists. The returned wrapper points at
        /// the new copy, not at this file.
        /// </summary>
        public IFileInfo CopyTo(string destFileName)
        {
            return new FileInfoProvider(_fInfo.CopyTo(destFileName).FullName);
        }

        public void Delete()
        {
            _fInfo.Delete();
        }

        /// <summary>
        /// Replaces the wrapped file, so one provider can be reused for another path.
        /// </summary>
        public void Initialize(string filename)
        {
            _fInfo = new System.IO.FileInfo(filename);
        }
    }
}
