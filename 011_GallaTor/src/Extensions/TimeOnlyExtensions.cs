using System.Globalization;

namespace GallaTor.Extensions
{
  /// <summary>
  /// Helpers for TimeOnly. Formatting uses the current culture unless a culture is passed.
  /// </summary>
  public static class TimeOnlyExtensions
  {
    /// <summary>
    /// Converts TimeOnly to DateTime, while keeping the date part to '1/1/0001' with 'DateTimeKind.Unspecified'.
    /// </summary>
    public static DateTime ToDateTime(this TimeOnly tTime)
    {
      // Fractions of a second are dropped.
      return new DateTime(1, 1, 1, tTime.Hour, tTime.Minute, tTime.Second, DateTimeKind.Unspecified);
    }

    public static string ToCustomString(this TimeOnly tTime, string format)
    {
      return tTime.ToString(format, CultureInfo.CurrentCulture);
    }

    public static string ToCustomString(this TimeOnly tTime, string format, CultureInfo culture)
    {
      return tTime.ToString(format, culture);
    }
  }
}
