using System;


namespace GallaTor.Wrappers;


/// <summary>
/// Wrapper for DateTime.Now and DateTime.UtcNow
/// </summary>
public class DateTimeProvider : IDateTime
  {
  /// <summary>
  /// Gets a <see cref="DateTime"/> object that is set to the current date and time on this computer, expressed as the local time.
  /// </summary>
  public DateTime Now
    => DateTime.Now;


  /// <summary>
  /// Gets a <see cref="DateTime"/> object that is set to the current date and time on this computer, expressed as the Coordinated Universal Time (UTC).
  /// </summary>
  public DateTime UtcNow
    => DateTime.UtcNow;
  }
