using System;
using System.Text;


namespace GallaTor.Extensions;

/// <summary>
/// Extensions de la classe <see cref="Int32"/>.
/// </summary>
public static class Int32Extensions {

    #region Extension publiques

    /// <summary>
    /// Retourne le <see cref="Int32"/> saisi au format nommbre.
    /// </summary>
    /// <param name="iNum">
    /// <see cref="Int32"/> à convertir en string
    /// </param>
    /// <returns>
    /// Retourne le <see cref="Int32"/> saisi au format nommbre.
    /// </returns>
    /// <example>
    /// Source :
    /// <code>
    /// Dim iVal As Integer = 5
    /// Dim sText As String = iVal.ToNumberString
    /// </code>
    /// Résultat :
    /// <code>
    /// sText == "5"
    /// </code>
    /// </example>
    public static string ToNumberString(this Int32 iNum)
        => iNum.ToString("N0");
    /// <summary>
    /// Retourne le <see cref="Int32"/> saisi au format nommbre.
    /// </summary>
    /// <param name="iNum">
    /// <see cref="Int32"/> à convertir en string
    /// </param>
    /// <param name="nbDecimales">
    /// Retourne le nombre de décimales à afficher.
    /// </param>
    /// <returns>
    /// Retourne le <see cref="Int32"/> saisi au format nommbre.
    /// </returns>
    /// <example>
    /// Source :
    /// <code>
    /// Dim iVal As Integer = 5
    /// Dim sText As String = iVal.ToNumberString(3)
    /// </code>
    /// Résultat :
    /// <code>
    /// sText == "5.000"
    /// </code>
    /// </example>
    public static string ToNumberString(this Int32 iNum, int nbDecimales) {
        // Integers have no fraction, so this only adds zeros: 5 with 3 gives "5.000" or "5,000"
        // depending on the current culture.
        string format = StringExtensions.ToFormatInvariant("N{0}", nbDecimales);
        // The current culture is used, unlike ToNumberInvariantString.
        return iNum.ToString(format);
    }
    /// <summary>
    /// Retourne le <see cref="Int32"/> saisi au format nommbre d'origien <see cref="System.Globalization.CultureInfo.InvariantCulture"/>.
    /// </summary>
    /// <param name="iNum">
    /// <see cref="Int32"/> à convertir en string
    /// </param>
    /// <returns>
    /// Retourne le <see cref="Int32"/> saisi au format nommbre d'origien <see cref="System.Globalization.CultureInfo.InvariantCulture"/>.
    /// </returns>
    /// <example>
    /// Source :
    /// <code>
    /// Dim iVal As Integer = 5
    /// Dim sText As String = iVal.ToNumberInvariantString
    /// </code>
    /// Résultat :
    /// <code>
    /// sText == "5"
    /// </code>
    /// </example>
    public static string ToNumberInvariantString(this int iNum)
        => iNum.ToString("N0", System.Globalization.CultureInfo.InvariantCulture).Replace(",", string.Empty);
    /// <summary>
    /// Retourne le <see cref="Int32"/> saisi au format nommbre d'origien <see cref="System.Globalization.CultureInfo.InvariantCulture"/>.
    /// </summary>
    /// <param name="iNum">
    /// <see cref="Int32"/> à convertir en string
    /// </param>
    /// <param name="nbDecimales">
    /// Retourne le nombre de décimales à afficher.
    /// </param>
    /// <returns>
    /// Retourne le <see cref="Int32"/> saisi au format nommbre d'origien <see cref="System.Globalization.CultureInfo.InvariantCulture"/>.
    /// </returns>
    /// <example>
    /// Source :
    /// <code>
    /// Dim iVal As Integer = 5
    /// Dim sText As String = iVal.ToNumberInvariantString(3)
    /// </code>
    /// Résultat :
    /// <code>
    /// sText == "5.000"
    /// </code>
    /// </example>
    public static string ToNumberInvariantString(this int iNum, int nbDecimales) {
        // With the invariant culture the group separator is "," and the decimal mark is ".".
        string format = StringExtensions.ToFormatInvariant("N{0}", nbDecimales);
        // Stripping the commas removes grouping but keeps the "." mark, so 1234567 with 2 gives
        // "1234567.00".
        return iNum.ToString(format, System.Globalization.CultureInfo.InvariantCulture).Replace(",", string.Empty);
    }
    /// <summary>
    /// Renvoi le <see cref="Int32"/> saisi au format chaine de représentation en fixe en affichant le nombre de caractère saisi.
    /// </summary>
    /// <param name="iNum">
    /// <see cref="Int32"/> à convertir en string
    /// </param>
    /// <param name="nbCar">
    /// Nombre de caractère à afficher.
    /// </param>
    /// <returns>
    /// Renvoi le <see cref="Int32"/> saisi au format chaine de représentation en fixe en affichant le nombre de caractère saisi.
    /// </returns>
    /// <example>
    /// Source :
    /// <code>
    /// Dim iVal As Integer = 5
    /// Dim sText As String = iVal.ToNumberFixedString(3)
    /// </code>
    /// Résultat :
    /// <code>
    /// sText == "005"
    /// </code>
    /// </example>
    public static string ToNumberFixedString(this Int32 iNum, int nbCar) {
        // The zero padding gives a minimum width only, so 12345 with 3 stays "12345".
        string format = StringExtensions.ToFormatInvariant("D{0}", nbCar);
        // Only the minus sign depends on culture with "D".
        return iNum.ToString(format);
    }
    /// <summary>
    /// Retourne le <see cref="Int32"/> saisi au format souhaité.
    /// </summary>
    /// <param name="iNum">
    /// <see cref="Int32"/> à convertir en string
    /// </param>
    /// <param name="format">
    /// Format de présentation souhaité.
    /// </param>
    /// <returns>
    /// Retourne le <see cref="Int32"/> saisi au format souhaité.
    /// </returns>
    public static string ToCustomString(this Int32 iNum, string format) => ToCustomString(iNum, format, System.Globalization.CultureInfo.CurrentCulture);
    /// <summary>
    /// Retourne le <see cref="Int32"/> saisi au format souhaité.
    /// </summary>
    /// <param name="iNum">
    /// <see cref="Int32"/> à convertir en string
    /// </param>
    /// <param name="format">
    /// Format de présentation souhaité.
    /// </param>
    /// <param name="culure">
    /// Culture d'affichage souhaité.
    /// </param>
    /// <returns>
    /// Retourne le <see cref="Int32"/> saisi au format souhaité.
    /// </returns>
    public static string ToCustomString(this Int32 iNum, string format, System.Globalization.CultureInfo culure) => iNum.ToString(format, culure);
    /// <summary>
    /// Retourne le <see cref="Int32"/> saisi au format chiffre romain.
    /// </summary>
    /// <param name="iNum">
    /// <see cref="Int32"/> à convertir en string
    /// </param>
    /// <returns>
    /// Retourne le <see cref="Int32"/> saisi au format chiffre romain.
    /// </returns>
    /// <example>
    /// Source :
    /// <code>
    /// Dim iVal As Integer = 1226
    /// Dim sText As String = iVal.ToChiffresRomains
    /// </code>
    /// Résultat :
    /// <code>
    /// sText == "MCCXXVI"
    /// </code>
    /// </example>
    public static string ToChiffresRomains(this Int32 iNum) {
        // Values 0 and below never enter the inner loop, so they give an empty string without
        // throwing.
        StringBuilder sRomainNum = new StringBuilder();
        // This working copy holds the remainder still left to write.
        int iNumLet = iNum;

        // Libelles des chiffres romains en décroissant
        string[] lstLettres = new string[] { "M", "D", "C", "L", "X", "V", "I" };

        // Valeurs des lettres romaines
        int[] lstValues = new int[] { 1000, 500, 100, 50, 10, 5, 1 };

        // Vérifie le dépassement de capacité.
        if (iNum > 3999)
            throw new OverflowException(StringExtensions.ToFormatInvariant(CB_Extensions.ToChiffresRomains_OverflowException, iNum));

        // i only takes the even indexes 0, 2, 4 and 6, which are M, C, X and I. The odd entries,
        // D, L and V, serve only as the five-value through i - 1.
        int i = 0;

        // Cherche dans quelle lettre appelle l'afficher le nom
        while (i <= 6) {
            while (iNumLet >= lstValues[i]) {
                // Recherche la lettre Arabe correspondant à la valeur de la soustraction.
                int iReste = iNumLet % lstValues[i];

                // valeur de la lettre-1
                int iPrecentValue = (int)((double)(iNumLet - iReste) / lstValues[i]);

                // On compare le reste au chiffre arabe courants
                if (iPrecentValue < 4) {
                    // Cas >0 et <4
                    for (int j = 1, loopTo = iPrecentValue; j <= loopTo; j++) {
                        // Digits 1 to 3 repeat the letter: 3 at X gives "XXX".
                        sRomainNum.Append(lstLettres[i]);
                    }
                }
                else if (iPrecentValue == 4) {
                    // Cas =4
                    sRomainNum.Append(lstLettres[i]);
                    // A 4 is written as a subtraction: 4 at C gives "CD". At i = 0, for M, this
                    // index would be -1, which the 3999 limit prevents.
                    sRomainNum.Append(lstLettres[i - 1]);
                }
                else if (iPrecentValue == 5) {
                    // Cas =5
                    sRomainNum.Append(lstLettres[i - 1]);
                }
                else if (iPrecentValue > 5 & iPrecentValue < 9) {
                    // Cas >5 et <9
                    sRomainNum.Append(lstLettres[i - 1]);
                    for (int j = 6, loopTo1 = iPrecentValue; j <= loopTo1; j++) {
                        sRomainNum.Append(lstLettres[i]);
                    }
                }
                else if (iPrecentValue == 9) {
                    // Cas =9
                    sRomainNum.Append(lstLettres[i]);
                    // A 9 uses the letter two steps up, 9 at X giving "XC". This is why i - 2 must
                    // exist, which holds for every index but 0.
                    sRomainNum.Append(lstLettres[i - 2]);
                }

                // The remainder is always below the current value, so the inner loop runs once per
                // letter.
                iNumLet = iReste;
            }

            // On passe à la lettre au dessus
            i = i + 2;
        }

        // On retoure le résultat
        return sRomainNum.ToString();

    }
    /// <summary>
    /// Retourne l'entier saisi au format date Oracle.
    /// </summary>
    /// <param name="iNum">
    /// <see cref="Int32"/> à convertir en <see cref="DateTime"/>
    /// </param>
    /// <param name="returnNullIfZero">
    /// Retourne la date par défaut si la valeur <paramref name="iNum"/> est égale à zero.
    /// </param>
    /// <returns>
    /// Retourne l'entier saisi au format date Oracle.
    /// </returns>
    public static DateTime ToOracleDate(this Int32 iNum, bool returnNullIfZero) {
        // When the flag is false, zero goes through the subtraction below and throws.
        if (iNum == 0 & returnNullIfZero)
            return new DateTime();

        // 1 maps to 01/01/0001: the date is the base, plus iNum days, minus 1.
        DateTime baseDate = new DateTime(1, 1, 1);
        // A result past 31/12/9999 makes AddDays throw ArgumentOutOfRangeException.
        DateTime calculDate = baseDate.AddDays(iNum);

        // Values of 0 or less go below DateTime.MinValue here and throw.
        DateTime resultDate = calculDate.AddDays(-1);
        // The result always has a midnight time, because iNum carries no fraction.
        return resultDate;
    }
    /// <summary>
    /// Renvoie la valeur <see cref="DateOnly"/> d'un <see cref="Int32"/>
    /// </summary>
    /// <param name="iNum">
    /// <see cref="Int32"/> à convertir
    /// </param>
    /// <param name="returnNullIfZero">
    /// Si la valeur est égal à 0, retourne <see cref="DateOnly"/> au défaut de la propriété annoncée.
    /// </param>
    /// <returns>
    /// Renvoie la valeur <see cref="DateOnly"/> d'un <see cref="Int32"/>
    /// </returns>
    public static DateOnly ToOracleDateOnly(this Int32 iNum, bool returnNullIfZero) {
        // The same zero rule applies as in ToOracleDate.
        if (iNum == 0 & returnNullIfZero)
            return new DateOnly();

        // The same base as ToOracleDate, so the two overloads return the same calendar day for the
        // same value.
        DateOnly baseDate = new DateOnly(1, 1, 1);
        // No cast is needed, because DateOnly.AddDays takes an int.
        DateOnly calculDate = baseDate.AddDays(iNum);

        // A value of 1 returns DateOnly.MinValue. Lower values throw.
        DateOnly resultDate = calculDate.AddDays(-1);
        // The day count keeps the same offset as the DateTime version.
        return resultDate;
    }
    /// <summary>
    /// Retourne le <see cref="Int32"/> saisi au format <see cref="Single"/>
    /// </summary>
    /// <param name="iNum">
    /// <see cref="Int32"/> à convertir en <see cref="Single"/>
    /// </param>
    /// <returns>
    /// <see cref="Int32"/> saisi au format <see cref="Single"/>
    /// </returns>
    public static Single ToSingle(this Int32 iNum)
        => iNum;
    /// <summary>
    /// Retourne le <see cref="Int32"/> saisi au format <see cref="double"/>
    /// </summary>
    /// <param name="iNum">
    /// <see cref="Int32"/> à convertir en <see cref="double"/>
    /// </param>
    /// <returns>
    /// <see cref="Int32"/> saisi au format <see cref="double"/>
    /// </returns>
    public static double ToDouble(this Int32 iNum)
        => iNum;

    #endregion
}
