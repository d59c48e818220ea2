using System;

namespace GallaTor.Wrappers
{
    /// <summary>
    /// Interface pour FileWrapper
    /// </summary>
    public interface IFileInfo
    {
        /// <summary>
        /// Proxy pour FileInfo.FullName
        /// </summary>
        string FullName { get; }

        /// <summary>
        /// Proxy pour FileInfo.Name
        /// </summary>
        string Name { get; }

        /// <summary>
        /// Proxy pour FileInfo.Extension
        /// </summary>
        string Extension { get; }

        /// <summary>
        /// Proxy pour FileInfo.CreationTime
        /// </summary>
        DateTime CreationTime { get; }

        /// <summary>
        /// Proxy pour FileInfo.LastWriteTime
        /// </summary>
        DateTime LastWriteTime { get; }

        /// <summary>
        /// Proxy pour FileInfo.Exists
        /// </summary>
        bool Exists { get; }

        /// <summary>
        /// Appelle le constructeur de FileInfo
        /// </summary>
        /// <param name="filename"></param>
        void Initialize(string filename);

        /// <summary>
        /// Appelle la méthode FileInfo.Delete
        /// </summary>
        void Delete();

        /// <summary>
        /// Appelle la méthode FileInfo.CopyTo
        /// </summary>
        /// <param name="destFileName">Nom du fichier de destination</param>
        /// <returns></returns>
        IFileInfo CopyTo(string destFileName);
    }
}
