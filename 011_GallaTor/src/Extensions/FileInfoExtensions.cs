using System;
using System.IO;
using System.Security.Cryptography;

namespace GallaTor.Extensions
{
    /// <summary>
    /// Entoure les extensions sur les variables du <see cref="System.IO.FileInfo"/>
    /// </summary>
    public static class FileInfoExtensions
    {
        /// <summary>
        /// Retourne la somme MD5 du fichier indiqué <paramref name="file"/> 
        /// </summary>
        /// <param name="file">Fichier</param>
        /// <returns>Somme MD5 de ce fichier</returns>
        public static string ToMD5Hash(this FileInfo file)
        {
            //Traitement des paramètres
            if (file == null) throw new ArgumentNullException(nameof(file));

            //Calcul le hash du fichier
            using (FileStream fs = new FileStream(file.FullName, FileMode.Open, FileAccess.Read))
            {
                // The stream is read to its end; an empty file still gives the 16-byte MD5 of no
                // data.
                using (MD5CryptoServiceProvider md5 = new MD5CryptoServiceProvider())
                {
                    byte[] hash = md5.ComputeHash(fs);
                    // The text form depends on ToUpperHexString, so case and separators follow that
                    // helper.
                    return hash.ToUpperHexString();
                }
            }
        }

        /// <summary>
        /// Retourne le nom du fichier ainsi que les parents du dossier ciblé en fonction de la profondeur <paramref name="depth"/> 
        /// </summary>
        /// <param name="file">Fichier</param>
        /// <param name="depth">Profondeur du retour (0..N)</param>
        /// <returns>"..." suivi des <paramref name="depth"/> dossiers parents et du nom du fichier, ou le nom complet du fichier si la profondeur dépasse celle du chemin</returns>
        /// <example>
        /// new FileInfo("c:/dossier1/dossier2/dossier3/nom.ext").ToEllipsedString(0) => ".../nom.ext"
        /// new FileInfo("c:/dossier1/dossier2/dossier3/nom.ext").ToEllipsedString(2) => ".../dossier2/dossier3/nom.ext"
        /// new FileInfo("c:/dossier1/dossier2/dossier3/nom.ext").ToEllipsedString(1) => ".../dossier3/nom.ext"
        /// new FileInfo("c:/dossier1/dossier2/dossier3/nom.ext").ToEllipsedString(4) => "c:/dossier1/dossier2/dossier3/nom.ext"
        /// </example>
        public static string ToEllipsedString(this FileInfo file, int depth)
        {
            //Traitement des paramètres
            if (file == null) throw new ArgumentNullException(nameof(file));

            //Caractère de séparation des dossiers suivant le système utilisé
            char separatorChar = Path.DirectorySeparatorChar;
            // FullName is absolute, so the first part before any separator is always the root,
            // e.g. the drive.
            string filePath = file.FullName;
            // Starting at Length makes the first search begin at the last character.
            int separatorPos = filePath.Length;
            //Parcours à l'envers
            for (; depth >= 0; depth--)
            {
                // Each pass finds the separator before the previous one; depth 1 on
                // "c:\a\b\c\n.ext" stops at the separator before "c", giving "...\c\n.ext". Depth
                // 0 still runs once to keep the file name.
                separatorPos = separatorPos > 0 ? filePath.LastIndexOf(separatorChar, separatorPos - 1) : -1;
                // No separator left means the depth goes past the root, so the full path is
                // returned untouched.
                if (separatorPos == -1) break;
            }
            //Tronque le chemin si un séparateur a été trouvé
            if (separatorPos != -1) return "...{0}".ToFormatInvariant(filePath.Substring(separatorPos));
            else return filePath;
        }

        /// <summary>
        /// Retourne le répertoire parent du fichier indiqué <paramref name="file"/> à la profondeur <paramref name="depth"/> 
        /// </summary>
        /// <param name="file">Fichier</param>
        /// <param name="depth">Profondeur du retour (1..N), 0 pour retourner le répertoire du fichier</param>
        /// <returns>Information du répertoire parent</returns>
        /// <example>
        /// new FileInfo("c:/dossier1/dossier2/dossier3/nom.ext").GetParentDirectory(0) => "dossier3"
        /// new FileInfo("c:/dossier1/dossier2/dossier3/nom.ext").GetParentDirectory(2) => "dossier1"
        /// new FileInfo("c:/dossier1/dossier2/dossier3/nom.ext").GetParentDirectory(1) => "dossier2"
        /// new FileInfo("c:/dossier1/dossier2/dossier3/nom.ext").GetParentDirectory(4) => "c:\"
        /// </example>
        public static DirectoryInfo GetParentDirectory(this FileInfo file, int depth)
        {
            //Traitement des paramètres
            if (file == null) throw new ArgumentNullException(nameof(file));

            DirectoryInfo directory = file.Directory;
            // Stops at the root rather than returning null, so a depth beyond the path gives the
            // root folder; a negative depth gives the file's own folder.
            for (; depth > 0 && directory != null && directory.Parent != null; depth--)
            {
                directory = directory.Parent;
            }
            return directory;
        }
    }
}
