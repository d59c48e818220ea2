using System.Globalization;

namespace GallaTor.Extensions
{
	/// <summary>
	/// Diverses méthodes d'extentions sur les Dates (Net ComFramework).
	/// </summary>
	public static class DateTimeExtensions
	{
		/// <summary>
		/// Formate une date selon le format donné en paramètre.
		/// </summary>
		/// <param name="dDate">La date.</param>
		/// <param name="format">Le format.</param>
		/// <returns>La date formatée.</returns>
		public static string ToCustomString(this DateTime dDate, string format)
		{
			// Named parts of the format follow the current thread culture.
			return dDate.ToString(format, CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// Formate une date selon le format donné en paramètre.
		/// </summary>
		/// <param name="dDate">La date.</param>
		/// <param name="format">Le format.</param>
		/// <param name="culture">La culture.</param>
		/// <returns>La date formatée.</returns>
		public static string ToCustomString(this DateTime dDate, string format, CultureInfo culture)
		{
			// Passing an explicit culture fixes names and separators for this call.
			return dDate.ToString(format, culture);
		}

		/// <summary>
		/// Teste si la date contient des heures, minutes ou secondes différentes de 0.
		/// </summary>
		/// <param name="dDate">La date.</param>
		/// <returns>La date contient-elle des heures, minutes ou secondes différentes de 0 ?</returns>
		public static bool HasTime(this DateTime dDate)
		{
			// Sub-millisecond ticks are ignored, so a value 0.5 ms after midnight counts as having
			// no time.
			return
				   dDate.Hour != 0
				|| dDate.Minute != 0
				|| dDate.Second != 0
				|| dDate.Millisecond != 0;
		}
	}
}
