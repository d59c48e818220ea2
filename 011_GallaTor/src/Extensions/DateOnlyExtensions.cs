using System.Globalization;

namespace GallaTor.Extensions
{
	/// <summary>
	/// Diverses méthodes d'extentions sur les Dates Net 6.
	/// </summary>
	public static class DateOnlyExtensions
	{
		/// <summary>
		/// Converti un DateOnly en DateTime.
		/// </summary>
		/// <param name="dDate">La date.</param>
		/// <returns>La date au format DateTime.</returns>
		public static DateTime ToDateTime(this DateOnly dDate)
		{
			// The result is midnight with Unspecified kind, so no time-zone conversion is implied.
			return dDate.ToDateTime(new TimeOnly(0, 0, 0), DateTimeKind.Unspecified);
		}

		/// <summary>
		/// Formate une date selon le format donné en paramètre.
		/// </summary>
		/// <param name="dDate">La date.</param>
		/// <param name="format">Le format.</param>
		/// <returns>La date formatée.</returns>
		public static string ToCustomString(this DateOnly dDate, string format)
		{
			// Month and day names and separators follow the current thread culture, so the output
			// varies by machine.
			return dDate.ToString(format, CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// Formate une date selon le format donné en paramètre.
		/// </summary>
		/// <param name="dDate">La date.</param>
		/// <param name="format">Le format.</param>
		/// <param name="culture">La culture.</param>
		/// <returns>La date formatée.</returns>
		public static string ToCustomString(this DateOnly dDate, string format, CultureInfo culture)
		{
			// Passing an explicit culture makes the output independent of the thread culture.
			return dDate.ToString(format, culture);
		}
	}
}
