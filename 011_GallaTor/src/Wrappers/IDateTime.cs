using System;


namespace GallaTor.Wrappers;


/// <summary>
/// Wrapper interface for DateTime.Now and DateTime.UtcNow
/// </summary>
public interface IDateTime
  {
  /// <summary>
  /// Gets a <see cref="DateTime"/> object that is set to the current date and time on this computer, expressed as the local time.
  /// </summary>
  DateTime Now { get; }


  /// <summary>
  /// Gets a <see cref="DateTime"/> object that is set to the current date and time on this computer, expressed as the Coordinated Universal Time (UTC).
  /// </summary>
  DateTime UtcNow { get; }
  }
