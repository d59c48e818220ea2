using System.Globalization;

namespace GallaTor.Extensions
{
	/// <summary>
	/// Diverses méthodes d'extentions sur les nombres décimaux.
	/// </summary>
	public static class DecimalExtensions
	{
		/// <summary>
		/// Formate un decimal en monnaie.
		/// </summary>
		/// <param name="dNum">Le nombre décimal.</param>
		/// <param name="nbDecimales">Le nombre de décimales.</param>
		/// <returns>La monnaie formatée.</returns>
		public static string ToCurrencyString(this decimal dNum, int nbDecimales)
		{
			// The currency symbol and its position come from the current culture. For example,
			// 1234.5 with 2 decimals gives "1 234,50 €" under fr-FR.
			var format = $"C{nbDecimales}".ToFormatInvariant();
			return dNum.ToString(format, CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// Formate un decimal en chaine avec le format de culture actuelle.
		/// </summary>
		/// <param name="dNum">Le nombre décimal.</param>
		/// <param name="nbDecimales">Le nombre de décimales.</param>
		/// <returns>La chaine formatée.</returns>
		public static string ToNumberString(this decimal dNum, int nbDecimales)
		{
			var format = $"N{nbDecimales}".ToFormatInvariant();
			return dNum.ToString(format, CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// Formate un decimal en chaine avec le format invariant (indépendant de la culture actuelle).
		/// </summary>
		/// <param name="dNum">Le nombre décimal.</param>
		/// <param name="nbDecimales">Le nombre de décimales.</param>
		/// <returns>La chaine formatée.</returns>
		public static string ToNumberInvariantString(this decimal dNum, int nbDecimales)
		{
			var format = $"N{nbDecimales}".ToFormatInvariant();
			return dNum.ToString(format, CultureInfo.InvariantCulture);
		}

		/// <summary>
		/// Formate un decimal en chaine avec le format invariant et sans séparateur de milliers (indépendant de la culture actuelle).
		/// </summary>
		/// <param name="dNum">Le nombre décimal.</param>
		/// <param name="nbDecimales">Le nombre de décimales.</param>
		/// <returns>La chaine formatée.</returns>
		public static string ToNumberInvariantStringWithoutThousandSeparator(this decimal dNum, int nbDecimales)
		{
			var format = $"N{nbDecimales}".ToFormatInvariant();
			// Under the invariant culture the thousands separator is "," and the decimal point is
			// ".". For example, 1234.5 gives "1,234.50" and then "1234.50".
			return dNum.ToString(format, CultureInfo.InvariantCulture).Replace(",", string.Empty);
		}

		/// <summary>
		/// Formate un decimal en pourcentage.
		/// </summary>
		/// <param name="dNum">Le nombre décimal.</param>
		/// <param name="nbDecimales">Le nombre de décimales.</param>
		/// <returns>La chaine formatée.</returns>
		public static string ToPourcentString(this decimal dNum, int nbDecimales)
		{
			// P multiplies by 100. For example, 0.125 with 1 decimal gives "12.5 %" (the spacing
			// depends on the culture).
			var format = $"P{nbDecimales}".ToFormatInvariant();
			return dNum.ToString(format, CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// Formate un decimal selon un motif passé en paramètre.
		/// </summary>
		/// <param name="dNum">Le nombre décimal.</param>
		/// <param name="format">Le motif.</param>
		/// <returns>La chaine formatée.</returns>
		public static string ToCustomString(this decimal dNum, string format)
		{
			return dNum.ToString(format, CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// Arrondi un décimal sans décimales.
		/// </summary>
		/// <param name="number">Le décimal à arrondir.</param>
		/// <returns>Le décimal arrondi.</returns>
		public static decimal Arrondi(this decimal number)
		{
			return Arrondi(number, 0);
		}

		/// <summary>
		/// Arrondi un décimal avec une précision donnée en paramètre.
		/// </summary>
		/// <param name="number">Le décimal à arrondir.</param>
		/// <param name="nbDecimales">La précision : nombre de décimales.</param>
		/// <returns>Le décimal arrondi.</returns>
		public static decimal Arrondi(this decimal number, int nbDecimales)
		{
			// Shifting the fraction by the precision means 2.345 at 2 decimals gives 34.5. The
			// fraction text, without trailing zeros, is then checked for exactly "5".
			var multiple = (number - decimal.Truncate(number)) * (decimal)Math.Pow(10, nbDecimales);
			// Commas are normalised to split integer from fraction. Values without a "." skip
			// the special case.
			var tabDec = multiple.ToString(CultureInfo.InvariantCulture).Replace(".", ",").Split(',');
			if (tabDec.Length > 1 && tabDec[1].Trim().TrimEnd('0') == "5")
			{
				// Adding 10^-(n+1) pushes an exact half upward. For example, 2.345 becomes 2.346,
				// which rounds to 2.35 instead of the banker's 2.34.
				return Math.Round(number + (0.1m / (decimal)Math.Pow(10, nbDecimales)), nbDecimales);
			}

			// Math.Round on decimal uses banker's rounding by default. For example, 2.5 becomes 2.
			return Math.Round(number, nbDecimales);
		}

		/// <summary>
		/// Retourne le nombre de décimales significatives du nombre décimal donné en paramètre.
		/// </summary>
		/// <param name="number">Le décimal.</param>
		/// <returns>Le nombre de décimales.</returns>
		public static int NombreDecimales(this decimal number)
		{
			// Trailing zeros are ignored. For example, 1.2300 gives "1.23", which has 2 decimals.
			var strNumber = number.ToString(CultureInfo.InvariantCulture).TrimEnd('0');
			var pos = strNumber.IndexOf(".", StringComparison.OrdinalIgnoreCase);
			// Integers, and values such as 5.000 that reduce to "5.", return 0.
			return pos >= 0 ? strNumber.Length - pos - 1 : 0;
		}

		/// <summary>
		/// Supprime les zéros insignifiants d'un nombre décimal.
		/// </summary>
		/// <param name="number">Le décimal.</param>
		/// <returns>Le décimal sans zéros insignifiants (0,0400 devient 0,04).</returns>
		public static decimal TrimUnnecessaryZeros(this decimal number)
		{
			decimal dRes;
			var strNumber = number.ToString(CultureInfo.InvariantCulture);
			dRes = number;
			// Without a decimal point there is nothing to trim. This check keeps zeros such as
			// those in 100 intact.
			if (strNumber.Contains('.'))
			{
				strNumber = strNumber.TrimEnd('0');
				// The point is removed after the zeros. For example, "3.000" becomes "3." and then
				// "3".
				strNumber = strNumber.TrimEnd('.');

				if (!decimal.TryParse(strNumber, NumberStyles.Any, CultureInfo.InvariantCulture, out dRes))
				{
					throw new InvalidOperationException(CB_Extensions.TrimUnnecessaryZeros_InvalidOprerationException.ToFormatInvariant(number, strNumber));
				}
			}

			return dRes;
		}
	}
}
