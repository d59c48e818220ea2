// Stand-in: System.DateOnly of .NET 6+, which net48 and Mono lack. Only the members the project calls, over DateTime.
using System.Globalization;

namespace System;

[Serializable]
public readonly struct DateOnly : IComparable, IComparable<DateOnly>, IEquatable<DateOnly>, IFormattable
{
    private readonly int _dayNumber;

    private DateOnly(int dayNumber) => _dayNumber = dayNumber;

    public DateOnly(int year, int month, int day) : this(DayNumberOf(new DateTime(year, month, day))) { }

    public static DateOnly MinValue => new(0);

    public int Year => Date.Year;
    public int Month => Date.Month;
    public int Day => Date.Day;
    public DayOfWeek DayOfWeek => Date.DayOfWeek;

    private DateTime Date => new(_dayNumber * TimeSpan.TicksPerDay);

    private static int DayNumberOf(DateTime date) => (int)(date.Ticks / TimeSpan.TicksPerDay);

    public static DateOnly FromDateTime(DateTime dateTime) => new(DayNumberOf(dateTime));

    /// <summary>
    /// Only int overflow is checked: a day before 0001-01-01 or after 9999-12-31 is stored and
    /// fails when read through Date, where DateOnly.AddDays throws ArgumentOutOfRangeException at
    /// once.
    /// </summary>
    public DateOnly AddDays(int value) => new(checked(_dayNumber + value));
    public DateOnly AddMonths(int value) => FromDateTime(Date.AddMonths(value));

    public DateTime ToDateTime(TimeOnly time) => Date.Add(time.ToTimeSpan());
    public DateTime ToDateTime(TimeOnly time, DateTimeKind kind) => DateTime.SpecifyKind(ToDateTime(time), kind);

    public override string ToString() => ToString("d", null);
    public string ToString(string format) => ToString(format, null);
    public string ToString(IFormatProvider provider) => ToString("d", provider);
    /// <summary>
    /// Formats through DateTime, so "o" also prints a midnight time, where DateOnly gives
    /// yyyy-MM-dd.
    /// </summary>
    public string ToString(string format, IFormatProvider provider) => Date.ToString(string.IsNullOrEmpty(format) ? "d" : format, provider);


    public int CompareTo(DateOnly value) => _dayNumber.CompareTo(value._dayNumber);
    public int CompareTo(object value) => value is null ? 1 : value is DateOnly d ? CompareTo(d) : throw new ArgumentException(nameof(DateOnly), nameof(value));
    public bool Equals(DateOnly other) => _dayNumber == other._dayNumber;
    public override bool Equals(object obj) => obj is DateOnly d && Equals(d);
    public override int GetHashCode() => _dayNumber;

    public static bool operator ==(DateOnly left, DateOnly right) => left._dayNumber == right._dayNumber;
    public static bool operator !=(DateOnly left, DateOnly right) => left._dayNumber != right._dayNumber;
    public static bool operator <(DateOnly left, DateOnly right) => left._dayNumber < right._dayNumber;
    public static bool operator <=(DateOnly left, DateOnly right) => left._dayNumber <= right._dayNumber;
    public static bool operator >(DateOnly left, DateOnly right) => left._dayNumber > right._dayNumber;
    public static bool operator >=(DateOnly left, DateOnly right) => left._dayNumber >= right._dayNumber;
}
