using System;

namespace GallaTor.Extensions
{
    /// <summary>
    /// Extensions de la classe <see cref="Single"/>.
    /// </summary>
    public static class SingleExtensions
    {

        #region Extensions publiques

        /// <summary>
        /// Retourne le <see cref="Single"/> saisi au format monétaire.
        /// </summary>
        /// <param name="sNum">
        /// <see cref="Single"/> à convertir
        /// </param>
        /// <param name="nbDecimales">
        /// Nombre de décimales à afficher
        /// </param>
        /// <returns>
        /// Retourne le <see cref="Single"/> saisi au format monétaire.
        /// </returns>
        /// <example>
        /// <code>
        /// Single sbl = 1000
        /// String text = sbl.ToCurrencyString(0)
        /// 'text == 1 000 €
        /// 
        /// text = sbl.ToCurrencyString(2)
        /// 'text == 1 000.00 €
        /// </code>
        /// </example>
        public static string ToCurrencyString(this Single sNum, int nbDecimales)
        {
            // The invariant culture only builds the specifier. The currency symbol and separators
            // come from the current culture in the next line.
            string format = StringExtensions.ToFormatInvariant("C{0}", nbDecimales);
            // A float holds about seven significant digits, so large amounts shown with decimals
            // can display rounding.
            return sNum.ToString(format);
        }
        /// <summary>
        /// Retourne le <see cref="Single"/> saisi au format nombre.
        /// </summary>
        /// <param name="sNum">
        /// <see cref="Single"/> à convertir
        /// </param>
        /// <param name="nbDecimales">
        /// Nombre de décimales à afficher
        /// </param>
        /// <returns>
        /// Retourne le <see cref="Single"/> saisi au format nombre.
        /// </returns>
        /// <example>
        /// <code>
        /// Single sbl = 1000
        /// String text = sbl.ToNumberString(0)
        /// 'text == 1 000
        /// 
        /// text = sbl.ToNumberString(2)
        /// 'text == 1 000.00
        /// </code>
        /// </example>
        public static string ToNumberString(this Single sNum, int nbDecimales)
        {
            // With nbDecimales = 0 the value is rounded, and the grouping follows the current
            // culture.
            string format = StringExtensions.ToFormatInvariant("N{0}", nbDecimales);
            // A negative count makes an invalid specifier, and ToString throws FormatException.
            return sNum.ToString(format);
        }
        /// <summary>
        /// Retourne le <see cref="Single"/> saisi au format pourcentage.
        /// </summary>
        /// <param name="sNum">
        /// <see cref="Single"/> à convertir
        /// </param>
        /// <param name="nbDecimales">
        /// Nombre de décimales à afficher
        /// </param>
        /// <returns>
        /// Retourne le <see cref="Single"/> saisi au format pourcentage.
        /// </returns>
        /// <example>
        /// <code>
        /// Single sbl = 10
        /// String text = sbl.ToPourcentString(0)
        /// 'text == 10%
        /// 
        /// text = sbl.ToPourcentString(2)
        /// 'text == 10.00%
        /// </code>
        /// </example>
        public static string ToPourcentString(this Single sNum, int nbDecimales)
        {
            // "P" multiplies by 100, so 0.1 gives about "10.00 %" and 10 gives "1,000.00 %".
            string format = StringExtensions.ToFormatInvariant("P{0}", nbDecimales);
            // The percent symbol and its spacing follow the current culture.
            return sNum.ToString(format);
        }
        /// <summary>
        /// Retourne le <see cref="Single"/> saisi au format souhaité.
        /// </summary>
        /// <param name="sNum">
        /// <see cref="Single"/> à convertir
        /// </param>
        /// <param name="format">
        /// Format d'affichage souhaité.
        /// </param>
        /// <returns>
        /// Retourne le <see cref="Single"/> saisi au format souhaité.
        /// </returns>
        /// <example>
        /// <code>
        /// Single sbl = 10
        /// String text = sbl.ToCustomString("0")
        /// 'text == 10
        /// </code>
        /// </example>
        public static string ToCustomString(this Single sNum, string format)
        {
            // An invalid format throws FormatException.
            return sNum.ToString(format);
        }
        /// <summary>
        /// Retourne le <see cref="Single"/> saisi au format date oracle.
        /// </summary>
        /// <param name="sNum">
        /// <see cref="Single"/> à convertir en <see cref="DateTime"/>
        /// </param>
        /// <param name="returnNullIfZero">
        /// Retourne la date par défaut si la valeur est zéro.
        /// </param>
        /// <returns>
        /// Retourne le <see cref="Single"/> saisi au format date oracle.
        /// </returns>
        /// <example>
        /// <code>
        /// <![CDATA[
        ///Dim sValue As Single = dr("DATE_MOUVEMENT")
        ///Dim recTmp As New MyTestRecord
        ///recTmp.DateMouvement = sValue.ToOracleDateTime(false)
        /// ]]>
        /// </code>
        /// </example>
        public static DateTime ToOracleDateTime(this Single sNum, bool returnNullIfZero)
        {
            // When the flag is false, zero reaches the subtraction below and throws.
            if (sNum == 0 & returnNullIfZero)
                return new DateTime();

            // 1 maps to 01/01/0001, as in the double and integer versions.
            DateTime baseDate = new DateTime(1, 1, 1);
            // The float widens to double, so its fraction becomes a time of day, with float
            // precision.
            DateTime calculDate = baseDate.AddDays(sNum);

            // Values below 1 go below DateTime.MinValue here and throw.
            DateTime resultDate = calculDate.AddDays(-1);
            // Unlike the DateOnly version, a fractional input keeps its time of day.
            return resultDate;
        }
        /// <summary>
        /// Retourne le <see cref="Single"/> saisi au format date oracle.
        /// </summary>
        /// <param name="sNum">
        /// <see cref="Single"/> à convertir en <see cref="DateOnly"/>
        /// </param>
        /// <param name="returnNullIfZero">
        /// Retourne la date par défaut si la valeur est zéro.
        /// </param>
        /// <returns>
        /// Retourne le <see cref="Single"/> saisi au format date oracle.
        /// </returns>
        /// <example>
        /// <code>
        /// <![CDATA[
        ///Dim sValue As Single = dr("DATE_MOUVEMENT")
        ///Dim recTmp As New MyTestRecord
        ///recTmp.DateMouvement = sValue.ToOracleDateOnly(false)
        /// ]]>
        /// </code>
        /// </example>
        public static DateOnly ToOracleDateOnly(this Single sNum, bool returnNullIfZero)
        {
            // When the flag is false, zero still goes through the subtraction and throws.
            if (sNum == 0 & returnNullIfZero)
                return new DateOnly();

            // This uses the same base as the DateTime version.
            DateOnly baseDate = new DateOnly(1, 1, 1);
            // The fraction is truncated toward zero, so 2.9 gives the same day as 2.
            DateOnly calculDate = baseDate.AddDays((int)sNum);

            // A count of 1 or of any value between 1 and 2 gives DateOnly.MinValue. Smaller values
            // throw.
            DateOnly resultDate = calculDate.AddDays(-1);
            // This returns the same day as ToOracleDateTime, but without the time.
            return resultDate;
        }
        /// <summary>
        /// Retourne le <see cref="Single"/> saisi au format <see cref="double"/>
        /// </summary>
        /// <param name="sNum">
        /// <see cref="Single"/> à convertir au format <see cref="double"/>
        /// </param>
        /// <returns>
        /// <see cref="Single"/> saisi au format <see cref="double"/>
        /// </returns>
        public static double ToDouble(this float sNum)
        {
            // The widening is exact: the double holds the float bit for bit, including NaN and
            // infinities.
            return Convert.ToDouble(sNum);
        }

        #endregion
    }
}
