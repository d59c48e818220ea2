using System;


namespace GallaTor.Extensions
{
    /// <summary>
    /// Extensions de la classe <see cref="double"/>
    /// </summary>
    public static class DoubleExtensions
    {

        #region Extensions pubiques

        /// <summary>
        /// Retourne la valeur au format monétaire.
        /// </summary>
        /// <param name="dNum">
        /// Valeur à formater
        /// </param>
        /// <param name="nbDecimales">
        /// Nombre de décimales à afficher
        /// </param>
        /// <returns></returns>
        /// <example>
        /// <code>
        /// double dbl = 1000;
        /// string text = dbl.ToCurrencyString(0);
        /// //text == 1 000 €
        /// 
        /// text = dbl.ToCurrencyString(2);
        /// //text == 1 000.00 €
        /// </code>
        /// </example>
        public static string ToCurrencyString(this double dNum, int nbDecimales)
        {
            // The specifier is built with the invariant culture so the digit count is always
            // written with ASCII digits; for nbDecimales = 2 this gives "C2". A negative count
            // makes an invalid specifier and ToString throws FormatException.
            string format = StringExtensions.ToFormatInvariant("C{0}", nbDecimales);
            // Formatting uses the current culture, so the currency symbol, group separator and
            // decimal mark follow the thread culture, not the invariant one.
            return dNum.ToString(format);
        }
        /// <summary>
        /// Retourne la valeur au format nombre.
        /// </summary>
        /// <param name="dNum">
        /// Valeur à formater
        /// </param>
        /// <param name="nbDecimales">
        /// Nombre de décimales à afficher
        /// </param>
        /// <returns></returns>
        /// <example>
        /// <code>
        /// double dbl = 1000;
        /// string text = dbl.ToNumberString(0);
        /// //text == 1 000
        /// 
        /// text = dbl.ToNumberString(2);
        /// //text == 1 000.00
        /// </code>
        /// </example>
        public static string ToNumberString(this double dNum, int nbDecimales)
        {
            // For nbDecimales = 0 the specifier is "N0", which keeps group separators but drops
            // every decimal.
            string format = StringExtensions.ToFormatInvariant("N{0}", nbDecimales);
            // The current culture decides the group and decimal separators of the result.
            return dNum.ToString(format);
        }
        /// <summary>
        /// Retourne la valeur au format pourcentage.
        /// </summary>
        /// <param name="dNum">
        /// Valeur à formater
        /// </param>
        /// <param name="nbDecimales">
        /// Nombre de décimales à afficher
        /// </param>
        /// <returns></returns>
        /// <example>
        /// <code>
        /// double dbl = 10;
        /// string text = dbl.ToPourcentString(0);
        /// //text == 10%
        /// 
        /// text = dbl.ToPourcentString(2);
        /// //text == 10.00%
        /// </code>
        /// </example>
        public static string ToPourcentString(this double dNum, int nbDecimales)
        {
            // The "P" specifier multiplies by 100 before formatting, so 0.1 gives "10.00 %" with
            // two decimals and 10 gives "1,000.00 %".
            string format = StringExtensions.ToFormatInvariant("P{0}", nbDecimales);
            return dNum.ToString(format);
        }
        /// <summary>
        /// Retourne la valeur au format souhaité.
        /// </summary>
        /// <param name="dNum">
        /// Valeur à formater
        /// </param>
        /// <param name="format">
        /// Format souhaité
        /// </param>
        /// <returns></returns>
        /// <example>
        /// <code>
        /// double dbl = 10;
        /// string text = dbl.ToCustomString("0");
        /// //text == 10
        /// </code>
        /// </example>
        public static string ToCustomString(this double dNum, string format)
        {
            // The format string is passed through unchecked; an invalid one throws FormatException
            // from ToString.
            return dNum.ToString(format);
        }
        /// <summary>
        /// Convertit la valeur double en date Oracle.
        /// </summary>
        /// <param name="dNum">
        /// Valeur <see cref="DateTime"/> d'Oracle sous format double
        /// </param>
        /// <param name="returnNullIfZero">
        /// Si <paramref name="dNum"/> est égal à zéro et que la valeur souhaitée est vrai, retourne la date par défaut
        /// </param>
        /// <returns>
        /// Retourne une <see cref="DateTime"/>
        /// </returns>
        /// <example>
        /// <code>
        /// <![CDATA[
        /// Dim sValue As Double = dr("DATE_MOUVEMENT")
        /// Dim recTmp As New MyTestRecord
        /// recTmp.DateMouvement = sValue.ToOracleDateTime(false)
        /// ]]>
        /// </code>
        /// </example>
        public static DateTime ToOracleDateTime(this double dNum, bool returnNullIfZero)
        {
            // Both operands are evaluated with the non short-circuit &, which is harmless here
            // because both are plain values. When dNum is 0 but returnNullIfZero is false, the
            // code falls through and computes a date.
            if (dNum == 0 & returnNullIfZero)
                return new DateTime();

            // Day 1 maps to 01/01/0001: the count is added to this base, then one day is removed.
            // For example 1 gives 01/01/0001 and 2 gives 02/01/0001.
            DateTime baseDate = new DateTime(1, 1, 1);
            // The fractional part of dNum is kept as a time of day, so 1.5 gives 01/01/0001 at
            // noon.
            DateTime calculDate = baseDate.AddDays(dNum);

            // Subtracting a day when the sum is still the base date, as for dNum = 0 or any value
            // below 1, goes below DateTime.MinValue and throws ArgumentOutOfRangeException.
            DateTime resultDate = calculDate.AddDays(-1);
            return resultDate;
        }
        /// <summary>
        /// Convertit la valeur double en date Oracle.
        /// </summary>
        /// <param name="dNum">
        /// Valeur <see cref="DateTime"/> d'Oracle sous format double
        /// </param>
        /// <param name="returnNullIfZero">
        /// Si <paramref name="dNum"/> est égal à zéro et que la valeur souhaitée est vrai, retourne la date par défaut
        /// </param>
        /// <returns>
        /// Retourne une <see cref="DateOnly"/>
        /// </returns>
        /// <example>
        /// <code>
        /// <![CDATA[
        /// Dim sValue As Double = dr("DATE_MOUVEMENT")
        /// Dim recTmp As New MyTestRecord
        /// recTmp.DateMouvement = sValue.ToOracleDateOnly(false)
        /// ]]>
        /// </code>
        /// </example>
        public static DateOnly ToOracleDateOnly(this double dNum, bool returnNullIfZero)
        {
            // When the flag is false, zero is converted like any other count and reaches the
            // subtraction below.
            if (dNum == 0 & returnNullIfZero)
                return new DateOnly();

            DateOnly baseDate = new DateOnly(1, 1, 1);
            // The cast to int truncates toward zero, so 2.9 is treated as 2. Values beyond the int
            // range give an unspecified result under an unchecked cast.
            DateOnly calculDate = baseDate.AddDays((int)dNum);

            // A count of 0 or less leaves the date at or below DateOnly.MinValue after this step,
            // and AddDays throws ArgumentOutOfRangeException.
            DateOnly resultDate = calculDate.AddDays(-1);
            return resultDate;
        }
        /// <summary>
        /// Retourne le <see cref="double"/> saisi au format <see cref="Single"/>
        /// </summary>
        /// <param name="dNum">
        /// <see cref="double"/> à convertir au format <see cref="Single"/>
        /// </param>
        /// <returns>
        /// <see cref="double"/> saisi au format <see cref="Single"/>
        /// </returns>
        public static Single ToSingle(this double dNum)
        {
            // Convert.ToSingle rounds to the nearest float, so precision is lost beyond about
            // seven significant digits. Values outside the float range become infinity.
            return Convert.ToSingle(dNum);
        }

        #endregion
    }
}
