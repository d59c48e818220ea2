using System.Collections.Generic;
using System.IO;
using System.IO.Abstractions;


namespace GallaTor.Extensions;

/// <summary>
/// Extensions de la classe <see cref="IDirectoryInfo"/>.
/// </summary>
public static class IDirectoryInfoExtensions {

    #region Fonction Publiques

    /// <summary>
    /// Retourne un ensemble de fichiers présent dans le dossier courant selon le motif de recherche et l'option de recherche souhaité.
    /// </summary>
    /// <param name="source">
    /// Le dossier courant.
    /// </param>
    /// <param name="searchPattern">
    /// Le motif de recherche.
    /// </param>
    /// <param name="searchOption">
    /// Les options de recherche.
    /// </param>
    /// <returns>
    /// Retourne un ensemble de fichiers présent dans le dossier courant selon le motif de recherche et l'option de recherche souhaité.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// Levée lorsque <paramref name="source"/> est null.
    /// </exception>
    public static List<IFileInfo> ListFiles(this IDirectoryInfo source, string searchPattern, SearchOption searchOption) {
        // Vérifie que l'argument existe bien
        if (source is null)
            throw new ArgumentNullException(nameof(source));

        // On récupère l'objet FileSystem
        IFileSystem fs = source.FileSystem;

        // On prépare l'objet résultat.
        List<IFileInfo> results = [];

        // On parcoure la liste des fichiers correspondants
        foreach (string item in fs.Directory.GetFiles(source.FullName, searchPattern, searchOption)) {
            // The returned list holds wrappers from the same file system as source, so mock file
            // systems keep working in tests.
            results.Add(fs.FileInfo.New(item));
        }

        // Et on le retourne.
        return results;

    }
    /// <summary>
    /// Copie de façon récursive le contenue d'un dossier vers un autre dossier.
    /// </summary>
    /// <param name="source">
    /// Le dossier source.
    /// </param>
    /// <param name="dest">
    /// Le dossier cible
    /// </param>
    /// <exception cref="ArgumentNullException">
    /// Levée lorsqu'un des deux arguments est null.
    /// </exception>
    public static void CopyToRecursively(this IDirectoryInfo source, IDirectoryInfo dest) {
        // Test les deux arguments source et dest
        if (source is null)
            throw new ArgumentNullException(nameof(source));
        else if (dest is null)
            throw new ArgumentNullException(nameof(dest));

        // Vérifie la hirarchie de la destination
        Stack<IDirectoryInfo> stack = new Stack<IDirectoryInfo>();
        // Every ancestor of dest is walked first so that each missing level can be created from
        // the root downward.
        IDirectoryInfo? current = dest;

        // Crée la hirarchie existente dans la pile
        while (current != null) {
            // Pushing the chain from the leaf up to the root makes the pops below come out root
            // first.
            stack.Push(current);
            // Parent is null at the root, which ends the walk.
            current = current.Parent;
        }

        // Parcour de la pile
        while (stack.Count > 0) {
            // The pop order goes from the root toward dest.
            current = stack.Pop();
            // Refresh avoids a stale cached Exists value inherited from when the object was built.
            current.Refresh();

            // Vérifie que le dossier existe et le crée si besoin.
            if (!current.Exists) {
                // A parent is created before its child, because the stack is emptied from the
                // root.
                current.Create();
            }
        }

        // On récupère l'objet FileSystem
        IFileSystem fs = source.FileSystem;

        // On parcours les dossiers à copier.
        foreach (string dirPath in fs.Directory.GetDirectories(source.FullName, "*", SearchOption.AllDirectories)) {
            // On les copie
            fs.Directory.CreateDirectory(dirPath.Replace(source.FullName, dest.FullName));
        }

        // On parcours les fichiers à copier.
        foreach (string newPath in fs.Directory.GetFiles(source.FullName, "*.*", SearchOption.AllDirectories)) {

            // on copie le fichier courant.
            fs.File.Copy(newPath, newPath.Replace(source.FullName, dest.FullName), overwrite: true);
        }
    }
    /// <summary>
    /// Supprime les dossiers vides dans le dossier courant de façon récursive.
    /// </summary>
    /// <param name="dir">
    /// Dossier courant.
    /// </param>
    /// <exception cref="ArgumentNullException">
    /// Levée lorsque <paramref name="dir"/> est null.
    /// </exception>
    public static void RemoveEmptyDirectories(this IDirectoryInfo dir) {
        // Vérifie que l'objet à traiter éxiste bien.
        if (dir is null)
            throw new ArgumentNullException(nameof(dir));

        // On lance la suppression récursive.
        TryRemoveEmptyDirectory(dir);
    }

    #endregion

    #region Fonctions Privées

    /// <summary>
    /// Supprime les dossiers vides de façon récursive
    /// </summary>
    /// <param name="dir">
    /// Dossier courant.
    /// </param>
    /// <returns>
    /// Retourne vrai si le dossier à bien été supprimé.
    /// </returns>
    private static bool TryRemoveEmptyDirectory(IDirectoryInfo dir) {
        // On récupère l'IFileSystem
        IFileSystem fs = dir.FileSystem;

        // On vérifie que le dossier courant existe bien.
        if (!fs.Directory.Exists(dir.FullName)) {
            // Arret de la récursivité
            return true;
        }

        // Vérifie si aucun fichier ou dossier n'existe pas dans le dossier courant.
        else if (fs.Directory.GetDirectories(dir.FullName).Length == 0) {

            // A folder with no subfolders is deleted only when it holds no files either. The "*.*"
            // pattern also matches names without an extension on Windows.
            if (fs.Directory.GetFiles(dir.FullName, "*.*", SearchOption.TopDirectoryOnly).Length == 0) {
                // The non-recursive Delete throws when the folder is not empty, so a file added
                // concurrently makes this throw instead of losing data.
                fs.Directory.Delete(dir.FullName);
                // true here also tells the caller loop that its listing has changed and must be
                // read again.
                return true;
            }

            // Aucun traitement, arret récursivité
            return false;
        }

        // On parcours chacun des dossier à la recherche de dossier vide.
        bool removed = true;
        // The listing is read again after each deletion, because the array from the previous
        // GetDirectories still names the folder that was removed.
        while (removed) {
            // The loop ends only after a full pass that deletes nothing.
            removed = false;

            // On parcour les dossiers
            foreach (string entry in fs.Directory.GetDirectories(dir.FullName)) {

                // Vérifie si un dossier a été supprimé, et on recommence le parcours
                if (TryRemoveEmptyDirectory(fs.DirectoryInfo.New(entry))) {
                    // A child that already vanished also returns true, which only causes one more
                    // pass.
                    removed = true;
                    // Breaking out right after the first deletion avoids walking a listing that is
                    // now stale.
                    break;
                }
            }
        }

        // Le dossier courant a pu devenir vide, on le supprime.
        if (fs.Directory.GetDirectories(dir.FullName).Length == 0
            && fs.Directory.GetFiles(dir.FullName, "*.*", SearchOption.TopDirectoryOnly).Length == 0) {
            // This removal lets empty chains collapse upward, so a/b/c that are all empty become
            // one deletion per level, innermost first. The root folder itself can be deleted too.
            fs.Directory.Delete(dir.FullName);
            // The caller sees true and lists its own children again.
            return true;
        }

        // Aucun traitement, arret récursivité
        return false;

    }

    #endregion

}
