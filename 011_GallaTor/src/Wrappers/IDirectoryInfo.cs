namespace GallaTor.Wrappers
{
    /// <summary>
    /// Interface pour DirectoryWrapper
    /// </summary>
    public interface IDirectoryInfo
    {
        /// <summary>
        /// Proxy pour DirectoryInfo.FullName
        /// </summary>
        string FullName { get; }

        /// <summary>
        /// Proxy pour DirectoryInfo.Exists
        /// </summary>
        bool Exists { get; }

        /// <summary>
        /// Appelle le constructeur de DirectoryInfo
        /// </summary>
        /// <param name="path"></param>
        void Initialize(string path);

        /// <summary>
        /// Appelle la méthode DirectoryInfo.Create
        /// </summary>
        void Create();

        /// <summary>
        /// Appelle la méthode Refresh de DirectoryInfo
        /// </summary>
        void Refresh();

        /// <summary>
        /// Appelle la méthode DirectoryInfo.GetFiles
        /// </summary>
        /// <returns></returns>
        IFileInfo[] GetFiles();

        /// <summary>
        /// Appelle la méthode DirectoryInfo.GetFiles avec searchPattern
        /// </summary>
        /// <param name="searchPattern">Masque DOS pour filtrer les éléments retournés</param>
        /// <returns></returns>
        IFileInfo[] GetFiles(string searchPattern);
    }
}
