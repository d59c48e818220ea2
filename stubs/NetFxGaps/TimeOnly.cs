// Stand-in: System.TimeOnly of .NET 6+, which net48 and Mono lack. Only the members the project calls, over TimeSpan.
namespace System;

[Serializable]
public readonly struct TimeOnly : IComparable, IComparable<TimeOnly>, IEquatable<TimeOnly>, IFormattable
{
    private readonly long _ticks;

    /// <summary>
    /// Ticks are wrapped modulo one day, not checked: 25 hours gives 01:00 and negative ticks stay
    /// negative, where TimeOnly throws ArgumentOutOfRangeException outside 0 to one day.
    /// </summary>
    public TimeOnly(long ticks) => _ticks = ticks % TimeSpan.TicksPerDay;
    public TimeOnly(int hour, int minute, int second) : this(hour, minute, second, 0) { }
    public TimeOnly(int hour, int minute, int second, int millisecond) : this(new TimeSpan(0, hour, minute, second, millisecond).Ticks) { }


    public int Hour => ToTimeSpan().Hours;
    public int Minute => ToTimeSpan().Minutes;
    public int Second => ToTimeSpan().Seconds;
    public long Ticks => _ticks;

    public static TimeOnly FromDateTime(DateTime dateTime) => new(dateTime.TimeOfDay.Ticks);
    public TimeSpan ToTimeSpan() => new(_ticks);

    public override string ToString() => ToString("t", null);
    public string ToString(string format, IFormatProvider provider) => DateTime.MinValue.AddTicks(_ticks).ToString(string.IsNullOrEmpty(format) ? "t" : format, provider);

    public int CompareTo(TimeOnly value) => _ticks.CompareTo(value._ticks);
    public int CompareTo(object value) => value is null ? 1 : value is TimeOnly t ? CompareTo(t) : throw new ArgumentException(nameof(TimeOnly), nameof(value));
    public bool Equals(TimeOnly other) => _ticks == other._ticks;
    public override bool Equals(object obj) => obj is TimeOnly t && Equals(t);
    public override int GetHashCode() => _ticks.GetHashCode();

    public static bool operator ==(TimeOnly left, TimeOnly right) => left._ticks == right._ticks;
    public static bool operator !=(TimeOnly left, TimeOnly right) => left._ticks != right._ticks;
    public static bool operator <(TimeOnly left, TimeOnly right) => left._ticks < right._ticks;
    public static bool operator <=(TimeOnly left, TimeOnly right) => left._ticks <= right._ticks;
    public static bool operator >(TimeOnly left, TimeOnly right) => left._ticks > right._ticks;
    public static bool operator >=(TimeOnly left, TimeOnly right) => left._ticks >= right._ticks;
}
