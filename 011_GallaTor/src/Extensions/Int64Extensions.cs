using System;


namespace GallaTor.Extensions;

/// <summary>
/// Extensions de la classe <see cref="Int64"/>
/// </summary>
public static class Int64Extensions {

    #region Extensions Publiques

    /// <summary>
    /// Retourne le <see cref="Int64"/> à l'affichage au format nombre
    /// </summary>
    /// <param name="lNum">
    /// <see cref="Int64"/> à convertir en string
    /// </param>
    /// <returns>
    /// Retourne le <see cref="Int64"/> à l'affichage au format nombre
    /// </returns>
    /// <example>
    /// Source :
    /// <code>
    /// Dim iVal As Int64 = 3
    /// Dim sText As String = iVal.ToNumberString()
    /// </code>
    /// Résultat :
    /// <code>
    /// sText == "3"
    /// </code>
    /// </example>
    public static string ToNumberString(this Int64 lNum)
        => lNum.ToString("N0");
    /// <summary>
    /// Converti le <see cref="Int64"/> à l'affichage au format nombre
    /// </summary>
    /// <param name="lNum">
    /// <see cref="Int64"/> à convertir en string
    /// </param>
    /// <param name="nbCar">
    /// Nombre de caractère à afficher
    /// </param>
    /// <returns>
    /// Retourne le <see cref="Int64"/> à l'affichage au format nombre
    /// </returns>
    /// <example>
    /// Source :
    /// <code>
    /// Dim iVal As Int64 = 3
    /// Dim sText As String = iVal.ToNumberFixedString(4)
    /// </code>
    /// Résultat :
    /// <code>
    /// sText == "0003"
    /// </code>
    /// </example>
    public static string ToNumberFixedString(this Int64 lNum, int nbCar) {
        // Remise au format invariant
        string format = StringExtensions.ToFormatInvariant("D{0}", nbCar);

        // Retoune le résultat.
        return lNum.ToString(format);

    }
    /// <summary>
    /// Retourne <see cref="Int64"/> à l'affichage au format souhaité
    /// </summary>
    /// <param name="lNum">
    /// <see cref="Int64"/> à convertir en string
    /// </param>
    /// <param name="format">
    /// Format de présentation souhaité
    /// </param>
    /// <returns>
    /// Retourne <see cref="Int64"/> à l'affichage au format souhaité
    /// </returns>
    /// <example>
    /// Source :
    /// <code>
    /// Dim iVal As Int64 = 3
    /// Dim sText As String = iVal.ToCustomString("0")
    /// </code>
    /// Résultat :
    /// <code>
    /// sText == "3"
    /// </code>
    /// </example>
    public static string ToCustomString(this Int64 lNum, string format) {
        // An invalid format throws FormatException.
        return lNum.ToString(format);
    }
    /// <summary>
    /// Converti un 'Int64' en date Oracle.
    /// </summary>
    /// <param name="lNum">
    /// <see cref="Int64"/> à convertir en <see cref="DateTime"/>
    /// </param>
    /// <param name="returnNullIfZero">
    /// Retourne la date par défaut si la valeur est 0.
    /// </param>
    /// <returns>
    /// Retourne le <see cref="Int64"/> saisi au format date Oracle.
    /// </returns>
    /// <example>
    /// <code>
    /// <![CDATA[
    /// Dim sValue As Int64 = dr("DATE_MOUVEMENT")
    /// Dim recTmp As New MyTestRecord
    /// recTmp.DateMouvement = sValue.ToOracleDateTime(false)
    /// ]]>
    /// </code>
    /// </example>
    public static DateTime ToOracleDateTime(this Int64 lNum, bool returnNullIfZero) {
        // When the flag is false, zero reaches the subtraction below and throws.
        if (lNum == 0 & returnNullIfZero)
            return new DateTime();

        // The value is widened to double by AddDays, and numbers above 2^53 lose precision before
        // the range check.
        DateTime baseDate = new DateTime(1, 1, 1);
        // Values past 31/12/9999 throw ArgumentOutOfRangeException.
        DateTime calculDate = baseDate.AddDays(lNum);

        // 1 returns 01/01/0001. Values of 0 or less throw.
        DateTime resultDate = calculDate.AddDays(-1);
        // The result has a midnight time.
        return resultDate;
    }
    /// <summary>
    /// Converti un 'Int64' en date Oracle.
    /// </summary>
    /// <param name="lNum">
    /// <see cref="Int64"/> à convertir en <see cref="DateOnly"/>
    /// </param>
    /// <param name="returnNullIfZero">
    /// Retourne la date par défaut si la valeur est 0.
    /// </param>
    /// <returns>
    /// Retourne le <see cref="Int64"/> saisi au format date Oracle.
    /// </returns>
    /// <example>
    /// <code>
    /// <![CDATA[
    /// Dim sValue As Int64 = dr("DATE_MOUVEMENT")
    /// Dim recTmp As New MyTestRecord
    /// recTmp.DateMouvement = sValue.ToOracleDateOnly(false)
    /// ]]>
    /// </code>
    /// </example>
    public static DateOnly ToOracleDateOnly(this Int64 lNum, bool returnNullIfZero) {
        // Zero only short-circuits when the flag is set.
        if (lNum == 0 & returnNullIfZero)
            return new DateOnly();

        // This uses the same day-1 base as ToOracleDateTime.
        DateOnly baseDate = new DateOnly(1, 1, 1);
        // The cast to int is unchecked, so values past the int range wrap before AddDays and can
        // give a date or an exception unrelated to the input.
        DateOnly calculDate = baseDate.AddDays((int)lNum);

        // A count of 1 gives DateOnly.MinValue. Lower counts throw.
        DateOnly resultDate = calculDate.AddDays(-1);
        // The result matches the calendar day of ToOracleDateTime for in-range values.
        return resultDate;
    }
    /// <summary>
    /// Retourne le <see cref="Int64"/> saisi au format chaine de caractère formaté sous forme de taille informatique et une précision souhaité.
    /// </summary>
    /// <param name="lNum">
    /// <see cref="Int64"/> à convertir en chaine de caractère.
    /// </param>
    /// <param name="decimales">
    /// Précision souhaité.
    /// </param>
    /// <returns>
    /// Retourne le <see cref="Int64"/> saisi au format chaine de caractère formaté sous forme de taille informatique et une précision souhaité.
    /// </returns>
    public static string ToByteSizeToString(this Int64 lNum, int decimales) {
        // TeraBytes
        double TB = Math.Round(lNum / (Math.Pow(1024D, 4)), decimales);
        // GigaByte
        double GB = Math.Round(lNum / (Math.Pow(1024D, 3)), decimales);
        // MegaBytes
        double MB = Math.Round(lNum / (Math.Pow(1024D, 2)), decimales);
        // KiloBytes
        double KB = Math.Round(lNum / (1024D), decimales);

        // Test sur la taille du fichier.
        if (TB > 1)
            return StringExtensions.ToFormat("{0} TB", TB);
        else if (GB > 1)
            return StringExtensions.ToFormat("{0} GB", GB);
        else if (MB > 1)
            return StringExtensions.ToFormat("{0} MB", MB);
        else if (KB > 1)
            return StringExtensions.ToFormat("{0} KB", KB);
        else
            return StringExtensions.ToFormat("{0}B", Math.Round((decimal)lNum, decimales));
    }

    #endregion
}
