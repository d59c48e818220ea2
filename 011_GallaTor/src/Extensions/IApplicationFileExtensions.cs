namespace GallaTor.Extensions
{
    using GallaTor.Update;

    /// <summary>
    /// Extensions de la classe <see cref="IApplicationFile"/>
    /// </summary>
    public static class IApplicationFileExtensions
    {

        #region Extenstions publiques

        /// <summary>
        /// Retourne si l'objet courant possède le même contenue.
        /// </summary>
        /// <param name="file">
        /// <see cref="IApplicationFile"/> courante.
        /// </param>
        /// <param name="other">
        /// <see cref="IApplicationFile"/> à comparer
        /// </param>
        /// <returns>
        /// Retourne vrai si les deux <see cref="IApplicationFile"/> sont identiques.
        /// </returns>
        public static bool IsSameAs(this IApplicationFile file, IApplicationFile other)
        {
            // The cheapest test comes first. The key compares path, name and extension; a hash
            // collision can make two different files look equal here, and the later checks compare
            // size and content hash.
            if (file.ComputeKey() != other.ComputeKey())
                return false;

            // When size and content hash are equal but the paths differ, the result is still
            // false.
            if (file.Taille != other.Taille)
                return false;

            // The hash strings are compared ordinally and case-sensitively, so the same hash
            // written in different letter case does not match.
            if (file.Hash != other.Hash)
                return false;

            // true means the path, name, extension, size and hash all match.
            return true;
        }
        /// <summary>
        /// Crée et calcule une clé hash pour l'objet courant.
        /// </summary>
        /// <param name="file">
        /// <see cref="IApplicationFile"/> courante.
        /// </param>
        /// <returns>
        /// Retourne la clé hash
        /// </returns>
        public static int ComputeKey(this IApplicationFile file)
        {
            // Backslashes become forward slashes so that the same relative path gives the same key
            // whichever separator it was written with. Letter case is not normalised. A null
            // CheminRelatif throws NullReferenceException.
            string cheminNormalise = file.CheminRelatif.Replace('\\', '/');

            // HashCode.Combine is seeded randomly for each process, so this key must never be
            // saved or compared across runs.
            return HashCode.Combine(
                cheminNormalise,
                file.NomFichier,
                file.Extension
                );
        }

        #endregion

    }
}
