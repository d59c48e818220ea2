using System.Globalization;

namespace GallaTor.Extensions
{
	/// <summary>
	/// Diverses méthodes d'extentions sur les Dates (Net 6 et après).
	/// </summary>
	public static class DateTimeOffsetExtensions
	{
		/// <summary>
		/// Formate une date selon le format donné en paramètre.
		/// </summary>
		/// <param name="dDate">La date.</param>
		/// <param name="format">Le format.</param>
		/// <returns>La date formatée.</returns>
		public static string ToCustomString(this DateTimeOffset dDate, string format)
		{
			// The output follows the current thread culture. The offset shows only if the format
			// asks for it.
			return dDate.ToString(format, CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// Formate une date selon le format donné en paramètre.
		/// </summary>
		/// <param name="dDate">La date.</param>
		/// <param name="format">Le format.</param>
		/// <param name="culture">La culture.</param>
		/// <returns>La date formatée.</returns>
		public static string ToCustomString(this DateTimeOffset dDate, string format, CultureInfo culture)
		{
			// The explicit culture fixes names and separators for this call.
			return dDate.ToString(format, culture);
		}

		/// <summary>
		/// Teste si la date contient des heures, minutes ou secondes différentes de 0.
		/// </summary>
		/// <param name="dDate">La date.</param>
		/// <returns>La date contient-elle des heures, minutes ou secondes différentes de 0 ?</returns>
		public static bool HasTime(this DateTimeOffset dDate)
		{
			// The fields are read in the value's own offset, not in UTC. Ticks below one
			// millisecond are ignored.
			return
				   dDate.Hour != 0
				|| dDate.Minute != 0
				|| dDate.Second != 0
				|| dDate.Millisecond != 0;
		}
	}
}
