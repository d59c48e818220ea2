using System;
using System.IO;
using System.IO.Abstractions;
using System.Security.Cryptography;
using GallaTor.Core;

namespace GallaTor.Extensions;

/// <summary>
/// Méthodes d'extensions de la classe <see cref="IFileInfo"/>
/// </summary>
public static class IFileInfoExtensions {

    #region Méthodes Publiques

    /// <summary>
    /// Calcule le hash d'un fichier
    /// </summary>
    /// <param name="file">
    /// Fichier à hasher.
    /// </param>
    /// <param name="algo">
    /// Algorithme à utiliser.
    /// </param>
    /// <returns>
    /// Retourne le hash du fichier.
    /// </returns>
    /// <exception cref="NotSupportedException" />
    public static string ToHash(this IFileInfo file, HashType algo) {
        // Vérifie que l'objet existe bien
        if (file is null)
            throw new ArgumentNullException(nameof(file));

        // On récupère l'IFileSystem
        IFileSystem fs = file.FileSystem;

        // On crée un stream vers le fichier
        using FileSystemStream stream =
        fs.FileStream.New(file.FullName, FileMode.Open, FileAccess.Read);

        // The stream is opened before the algorithm is checked, so an unsupported value still
        // requires a readable file and throws only after it is opened.
        switch (algo) {
            // Calcul MD5
            case HashType.Md5:
                // The stream is read from its current position, which is 0 right after opening, to
                // the end.
                using (var md5 = MD5.Create()) {
                    //On récupère le hash du fichier.
                    byte[] hashBytes = md5.ComputeHash(stream);
                    // The hash is written in upper-case hexadecimal, 32 characters for MD5.
                    // Comparing these strings with other hashes depends on the same case.
                    return hashBytes.ToUpperHexString();
                }
            // Calcul SHA256
            case HashType.Sha256:
                // SHA-256 gives a 64-character hexadecimal string.
                using (var sha = SHA256.Create()) {
                    //On récupère le hash du fichier.
                    byte[] hashBytes = sha.ComputeHash(stream);
                    // The same case rule as for MD5 applies, so an Md5 hash and a Sha256 hash of a
                    // file never compare equal.
                    return hashBytes.ToUpperHexString();

                }
            // Algo invalide.
            default:
                // This is reached for any HashType value other than Md5 and Sha256, including
                // values cast from an int.
                throw new NotSupportedException();
        }

    }
    /// <summary>
    /// Retourne le chemin du fichier en string en ne conserçant que le nombre de dossier indiqué en fin de chemin.
    /// </summary>
    /// <param name="file">
    /// Fichier courant
    /// </param>
    /// <param name="depth">
    /// Nombre de dossier à conserver en fin de chemin.
    /// </param>
    /// <returns>
    /// Retourne le chemin du fichier courant.
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// Levée lorsque le fichier courant est null.
    /// </exception>
    public static string ToEllipsedString(this IFileInfo file, int depth) {
        // The separator comes from the physical file system rather than file.FileSystem, so a mock
        // using another separator can find no match and the full path is returned.
        IFileSystem fs = new FileSystem();
        // Vérifie que l'objet courant exisre bien
        if (file is null)
            throw new ArgumentNullException(nameof(file));

        // on récupère le séparateur
        char separator = fs.Path.DirectorySeparatorChar;

        // Le chemin à tronquer
        string input = file.FullName;
        // On envoi le curseur à la fin de la string
        int search = input.Length;

        // On utilise la methode LastIndexOf
        for (int i = depth; i >= 0; i--) {
            // On recherche la position de l'occurence.
            search = search > 0 ? input.LastIndexOf(separator, search - 1) : -1;

            // Fewer separators than requested means there is nothing to shorten, and the whole
            // path is returned. A search value that reaches 0 leaves nothing before it to search,
            // so the next pass gives -1 as well.
            if (search == -1) {
                // The loop runs depth + 1 times, so for C:\a\b\c\f.txt with depth 1 it finds the
                // separator before "b" and returns "...\b\c\f.txt". A negative depth searches
                // nothing and the path is returned whole.
                break;
            }
        }

        // On retourne le résultat
        if (search != -1) {
            // The slice starts on the separator itself, so the result always reads "...\dir".
            return StringExtensions.ToFormatInvariant("...{0}", input[search..]);
        }
        else {
            // The path is returned unchanged when no cut was made.
            return input;
        }

    }
    /// <summary>
    /// Retourne le dossier parent présent à la valeur de profondeur saisie.
    /// </summary>
    /// <param name="file">
    /// Fichier courant
    /// </param>
    /// <param name="depth">
    /// Profondeur souhaité. Si zero, retourne le dossier courant.
    /// </param>
    /// <returns>
    /// Retourne le dosier parent souhaité par la profondeur ou nulle si la profondeur du dossier parent est invalide
    /// </returns>
    /// <exception cref="ArgumentNullException">
    /// Levée lorsque <paramref name="file"/> est null.
    /// </exception>
    public static IDirectoryInfo? GetParentDirectory(this IFileInfo file, int depth) {
        // Vérifie que l'objet existe
        if (file is null)
            throw new ArgumentNullException(nameof(file));

        // On récupère le dossier courant
        IDirectoryInfo? current = file.Directory;

        // Récupère le dossier parent jusqu'à la profondeur souhaité
        while (depth > 0) {
            // The null-conditional access keeps going past the root: any depth beyond it returns
            // null instead of throwing. A negative depth returns the file's own folder.
            current = current?.Parent;
            // The parameter is a copy, so decrementing it does not affect the caller.
            depth--;
        }

        // On retourne le résultat.
        return current;
    }

    #endregion

}
