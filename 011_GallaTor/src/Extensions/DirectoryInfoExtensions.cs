using System;
using System.Collections.Generic;
using System.IO;

namespace GallaTor.Extensions
{
    /// <summary>
    /// Environne les extensions sur les variables du <see cref="System.IO.DirectoryInfo"/>
    /// </summary>
    public static class DirectoryInfoExtensions
    {
        /// <summary>
        /// Copie le contenu de du répertoire <paramref name="source"/> dans le répertoire de destination <paramref name="dest"/>
        /// </summary>
        /// <param name="source">Informations du répertoire source</param>
        /// <param name="dest">Informations du répertoire de destination</param>
        /// <exception cref="ArgumentNullException">Le paramètre <paramref name="source"/> est null, le paramètre <paramref name="dest"/> est null</exception>
        public static void CopyToRecursively(this DirectoryInfo source, DirectoryInfo dest)
        {
            //Traitement des paramètres
            if (source == null) throw new ArgumentNullException(nameof(source));
            // Both checks come before any folder is created, so a null destination leaves the disk
            // untouched.
            if (dest == null) throw new ArgumentNullException(nameof(dest));

            //Création du répertoire de destination et de ses répertoires parents
            Stack<DirectoryInfo> stack = new Stack<DirectoryInfo>();
            // Walks from the destination up to the root and pushes each level, so popping creates
            // the parents before their children.
            for (DirectoryInfo parent = dest; parent != null; parent = parent.Parent)
            {
                stack.Push(parent);
            }
            while (stack.Count > 0)
            {
                DirectoryInfo path = stack.Pop();
                // Refresh drops any cached Exists value so a folder made by an earlier pass is not
                // created again.
                path.Refresh();
                if (!path.Exists) path.Create();
            }

            //Création de tous les sous-répertoires du répertoire source dans le répertoire de destination
            foreach (string dirPath in System.IO.Directory.GetDirectories(source.FullName, "*", SearchOption.AllDirectories))
            {
                // Replace swaps every occurrence of the source path, not just the prefix; a source
                // path that also appears further down the tree would be rewritten there too.
                System.IO.Directory.CreateDirectory(dirPath.Replace(source.FullName, dest.FullName));
            }

            //Copie de tous les fichiers depuis le répertoire source dans le répertoire de destination
            foreach (string newPath in System.IO.Directory.GetFiles(source.FullName, "*.*", SearchOption.AllDirectories))
            {
                // Existing files at the destination are overwritten; sub-folders were created in
                // the loop above, so every target folder is already there.
                System.IO.File.Copy(newPath, newPath.Replace(source.FullName, dest.FullName), true);
            }
        }

        /// <summary>
        /// Supprime les sous répertoire vide depuis le répertoire <paramref name="dir"/>
        /// </summary>
        /// <param name="dir">Information du répertoire source</param>
        /// <exception cref="ArgumentNullException">Le paramètre <paramref name="dir"/> est null</exception>
        public static void RemoveEmptyDirectories(this DirectoryInfo dir)
        {
            //Traitement des paramètres
            if (dir == null) throw new ArgumentNullException(nameof(dir));
            //Suppression des dossiers vides
            TryRemoveEmptyDirectory(dir);
        }

        /// <summary>
        /// Supprime récursivement les répertoires vides depuis le répertoire <paramref name="dir"/>
        /// </summary>
        /// <param name="dir">Information du répertoire source</param>
        /// <returns>Répertoire vide supprimé</returns>
        private static bool TryRemoveEmptyDirectory(DirectoryInfo dir)
        {
            //Le répertoire n'existe pas déjà
            if (!System.IO.Directory.Exists(dir.FullName)) return true;

            //Le répertoire n'a pas de sous-répertoire
            if (System.IO.Directory.GetDirectories(dir.FullName).Length == 0)
            {
                //Le répertoire ne contient pas de fichier
                if (System.IO.Directory.GetFiles(dir.FullName, "*.*", SearchOption.TopDirectoryOnly).Length == 0)
                {
                    // Only reached when the folder has neither sub-folders nor files, so the
                    // non-recursive Delete does not throw for content.
                    System.IO.Directory.Delete(dir.FullName);
                    return true;
                }
                else
                    return false;
            }

            //Le répertoire a des sous-répertoires : on recommence tant qu'un sous-répertoire a été supprimé
            bool removed = true;
            // Restarts the listing after each deletion because the array read earlier would hold a
            // removed path; the loop stops once a full pass deletes nothing.
            while (removed)
            {
                removed = false;
                string[] folders = System.IO.Directory.GetDirectories(dir.FullName);
                for (int i = 0; i < folders.Length; ++i)
                {
                    if (TryRemoveEmptyDirectory(new DirectoryInfo(folders[i])))
                    {
                        removed = true;
                        break;
                    }
                }
            }

            //Le répertoire a pu devenir vide : on le supprime
            if (System.IO.Directory.GetDirectories(dir.FullName).Length == 0
                && System.IO.Directory.GetFiles(dir.FullName, "*.*", SearchOption.TopDirectoryOnly).Length == 0)
            {
                System.IO.Directory.Delete(dir.FullName);
                return true;
            }
            return false;
        }
    }
}
