using GallaTor.Objets.References;
using System;


namespace GallaTor.Extensions
{
    /// <summary>
    /// Extensions de la classe <see cref="Departement"/>
    /// </summary>
    public static class DepartementExtensions
    {
        #region Extension publiques

        /// <summary>
        /// Retourne le code décimale d'un <see cref="Departement"/>
        /// </summary>
        /// <param name="dept">
        /// <see cref="Departement"/>
        /// </param>
        /// <returns>
        /// Retourne le code décimale d'un <see cref="Departement"/>
        /// </returns>
        /// <exception cref="InvalidOperationException">
        /// Levée lorsque la valeur de <paramref name="dept"/> n'existe pas dans le dictionnaire inverse
        /// </exception>
        public static string ToDepartementString(this Departement dept)
        {
            // Chargement du dictinnaire inverse.
            DepartementDictionary dictInverse = DepartementDictionary.NewDictonary;

            // Recherche la clé par le biais de la valeur du dictionnaire
            if (!dictInverse.TryGetValue(dept, out string code))
                throw new InvalidOperationException(StringExtensions.ToFormatInvariant(CB_Extensions.ToDepartementString_InvalidOperationException, dept));

            // on retourne le code
            return code;
        }

        #endregion
    }
}
