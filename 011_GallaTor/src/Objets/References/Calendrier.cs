using System;
using System.Globalization;
using GallaTor.Objets.Core;
using GallaTor.Objets.Exceptions;
using static GallaTor.Extensions.StringExtensions;

namespace GallaTor.Objets.References
{
    /// <summary>
    /// Calendar
    /// </summary>
    [Serializable]
    public static class Calendrier
    {
        /// <summary>
        /// Gets the culture.
        /// </summary>
        /// <param name="cal">The cal.</param>
        /// <returns>CultureInfo.</returns>
        public static CultureInfo GetCulture(TypeCalendrier cal)
        {
            // Maps a calendar type to the culture used for formatting; unsupported types throw
            // ArgumentException.
            switch (cal)
            {
                // Hijri has no culture mapping and always throws.
                case TypeCalendrier.Hijri:
                    throw new ArgumentException(CB_Objets_References.Calendrier_GetCulture_ArgumentException.ToFormatInvariant(cal));

                // Republicain, Gregorien and the two France calendars resolve to fr-FR, so all
                // return the same calendar.
                case TypeCalendrier.FranceAlsaceMoselle:
                case TypeCalendrier.FranceHorsAlsaceMoselle:
                case TypeCalendrier.Republicain:
                case TypeCalendrier.Gregorien:
                    return new CultureInfo("fr-FR");

                default:
                    throw new ArgumentException(CB_Objets_References.Calendrier_GetCulture_ArgumentException.ToFormatInvariant(cal));
            }
        }

        /// <summary>
        /// Gets the calendar.
        /// </summary>
        /// <param name="cal">The cal.</param>
        /// <returns>Calendar.</returns>
        public static Calendar GetCalendar(TypeCalendrier cal)
        {
            // Returns the default calendar of the mapped culture, so it throws on the same types
            // as GetCulture.
            CultureInfo culture = GetCulture(cal);
            return culture.Calendar;
        }
    }
}
