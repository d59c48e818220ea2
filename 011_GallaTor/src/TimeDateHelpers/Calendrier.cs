using System.Globalization;
using GallaTor.Extensions;
using static GallaTor.TimeDateHelpers.CB_TimeDateHelpers;

namespace GallaTor.TimeDateHelpers
{
	/// <summary>
	/// La class Calendrier retourne la culture et le calendrier à utiliser
	/// </summary>
	public static class Calendrier
	{
		#region les méthodes statiques
		/// <summary>
		/// <div>
		/// Retourne une culture à partie d'un élément de l'énumération
		/// </div>
		/// </summary>
		/// <param name="cal">Le type de culture</param>
		/// <returns>La culture</returns>
		/// <exception cref="ArgumentException">Si la culture n'est pas spécifiée</exception>
		public static CultureInfo GetCulture(TypeCalendrier cal)
		{
			// The supported values map to the fr-FR culture, so HebrewIsrael yields the French
			// Gregorian calendar; any other value throws ArgumentException.
			return cal switch
			{
				TypeCalendrier.FrenchFrance or TypeCalendrier.HebrewIsrael or TypeCalendrier.FranceAlsaceMoselle or TypeCalendrier.FranceHorsAlsaceMoselle => new("fr-FR"),
				_ => throw new ArgumentException(Calendrier_GetCulture_ArgumentException.ToFormatInvariant(cal)),
			};
		}
		/// <summary>
		/// <div>
		/// Retourne un calendrier à partir d'un élément de l'énumération
		/// </div>
		/// </summary>
		/// <param name="cal">Le type de culture</param>
		/// <returns>Le calendrier</returns>
		/// <exception cref="ArgumentException">Si la culture n'est pas spécifiée</exception>
		public static Calendar GetCalendar(TypeCalendrier cal)
		{
			CultureInfo ci = GetCulture(cal);
			// Returns the calendar of a newly built culture, so each call gives a separate object.
			return ci.Calendar;
		}
		#endregion les méthodes statiques
	}
}
