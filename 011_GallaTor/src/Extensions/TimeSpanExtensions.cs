/*
 * Formats a TimeSpan as a duration through two CB_Extensions format strings, using the invariant
 * culture.
 */
using System.Globalization;

namespace GallaTor.Extensions
{
  public static class TimeSpanExtensions
  {
    /// <summary>
    /// Formate la valeur en durée.
    /// </summary>
    public static string ToDurationString(this TimeSpan tSpan)
    {
      string formatWithDays = CB_Extensions.ToDurationString_DaysSchema;
      string formatWithoutDays = CB_Extensions.ToDurationString_HoursSchema;

      // A span of 1 day 2:03:04 passes 1, 2, 3, 4 to the day format, while 2:03:04 passes only 2,
      // 3, 4 to the hour format.
      if (tSpan.Days > 0)
      {
        return string.Format(CultureInfo.InvariantCulture, formatWithDays, tSpan.Days, tSpan.Hours, tSpan.Minutes, tSpan.Seconds);
      }
      else
      {
        return string.Format(CultureInfo.InvariantCulture, formatWithoutDays, tSpan.Hours, tSpan.Minutes, tSpan.Seconds);
      }
    }
  }
}
