using System.IO;

namespace GallaTor.Config
{
    /// <summary>
    /// Informations de configuration provenant d'un fichier d'initialisation.
    /// </summary>
    public abstract class BaseUserSettings
    {
        /// <summary>
        /// Permet de lire un fichier INI en interprétant toutes les informations suivant la configuration retrouvée dans le fichier AppSettings de configuration.
        /// </summary>
        protected BaseUserSettings(string userConfigFileName)
        {
            // On récupère dans le fichier de configuration appSettings la présence d'un chemin alternatif pour ce fichier INI
            var sIniFichierName = System.Configuration.ConfigurationManager.AppSettings[userConfigFileName];

            // Maintenant on vérifie que le fichier existe
            var bFichierExiste = File.Exists(sIniFichierName);

            // Si le fichier n'existe pas, on part d'un nouveau fichier.
            Ini = new IniFile(sIniFichierName, !bFichierExiste);
        }

        /// <summary>
        /// Informations de l'objet de connexion au fichier INI.
        /// </summary>
        protected IniFile Ini { get; private set; }
    }
}
