using System;


namespace GallaTor.Extensions
{
    /// <summary>
    /// Extensions de la classe <see cref="Int16"/>.
    /// </summary>
    public static class Int16Extensions
    {

        #region Extension publiques

        /// <summary>
        /// Retourne le <see cref="Int16"/> à l'affichage au format nombre
        /// </summary>
        /// <param name="sNum">
        /// <see cref="Int16"/> à convertir en string
        /// </param>
        /// <returns>
        /// Retourne le <see cref="Int16"/> à l'affichage au format nombre
        /// </returns>
        /// <example>
        /// Source :
        /// <code>
        /// Dim iVal As short= 3
        /// Dim sText as string = iVal.ToNumberString
        /// </code>
        /// Résultat :
        /// <code>
        /// sText == "3"
        /// </code>
        /// </example>
        public static string ToNumberString(this Int16 sNum)
        {
            // "N0" adds the group separators of the current culture, so 1000 comes out as "1,000"
            // or "1 000".
            return sNum.ToString("N0");
        }
        /// <summary>
        /// Converti le <see cref="Int16"/> à l'affichage au format nombre
        /// </summary>
        /// <param name="sNum">
        /// <see cref="Int16"/> à convertir en string
        /// </param>
        /// <param name="nbCar">
        /// Nombre de caractère à afficher
        /// </param>
        /// <returns>
        /// Retourne le <see cref="Int16"/> à l'affichage au format nombre
        /// </returns>
        /// <example>
        /// Source :
        /// <code>
        /// Dim iVal As short= 3
        /// Dim sText as string = iVal.ToNumberFixedString(4)
        /// </code>
        /// Résultat :
        /// <code>
        /// sText == "0003"
        /// </code>
        /// </example>
        public static string ToNumberFixedString(this Int16 sNum, int nbCar)
        {
            // "D4" pads with leading zeros to four digits, so 3 gives "0003". A wider number is
            // never cut, and a negative number keeps its sign before the padding.
            string format = StringExtensions.ToFormatInvariant("D{0}", nbCar);
            // This short overload uses the current culture, which only affects the minus sign for
            // "D".
            return sNum.ToString(format);
        }
        /// <summary>
        /// Retourne <see cref="Int16"/> à l'affichage au format souhaité
        /// </summary>
        /// <param name="sNum">
        /// <see cref="Int16"/> à convertir en string
        /// </param>
        /// <param name="format">
        /// Format de présentation souhaité
        /// </param>
        /// <returns>
        /// Retourne <see cref="Int16"/> à l'affichage au format souhaité
        /// </returns>
        /// <example>
        /// Source :
        /// <code>
        /// Dim iVal As short= 3
        /// Dim sText as string = iVal.ToCustomString("0")
        /// </code>
        /// Résultat :
        /// <code>
        /// sText == "3"
        /// </code>
        /// </example>
        public static string ToCustomString(this Int16 sNum, string format)
        {
            // An invalid format throws FormatException.
            return sNum.ToString(format);
        }
        /// <summary>
        /// Retourne <see cref="Int16"/> au format Chiffres Romains
        /// </summary>
        /// <param name="sNum">
        /// <see cref="Int16"/> à convertir en string
        /// </param>
        /// <returns>
        /// Retourne le <see cref="Int16"/> saisi au format Chiffres Romains
        /// </returns>
        /// <example>
        /// Source :
        /// <code>
        /// Dim iVal As Int16 = 1226
        /// Dim sText As String = iVal.ToChiffresRomains
        /// </code>
        /// Résultat :
        /// <code>
        /// sText == "MCCXXVI"
        /// </code>
        /// </example>
        public static string ToChiffresRomains(this Int16 sNum)
        {
            // The value is widened so the Int32 converter handles it, along with its limit of 3999
            // and its empty result for 0 and negative values.
            return ((int)sNum).ToChiffresRomains();
        }

        #endregion

    }
}
