/*
 * Converts a database DateTime value to a DateOnly, mapping null and DBNull to null; the string
 * form uses the invariant culture, for example 04/26/2006, or is empty for null.
 */
using System;
using System.Globalization;

namespace GallaTor.Data.Converters;

public sealed class DateTimeToDateOnlyDataConverter : IStringDataConverter, IDataConverter<DateOnly?>
{
    public DateOnly? Convert(object dbValue)
    {
        if (dbValue is null || dbValue == DBNull.Value)
        {
            return null;
        }

        // Any other type throws InvalidCastException.
        DateTime dtDateTime = (DateTime)dbValue;
        return DateOnly.FromDateTime(dtDateTime);
    }

    string IStringDataConverter.StringConvert(object dbValue)
    {
        DateOnly? dateOnlyValue = Convert(dbValue);
        return dateOnlyValue is not DateOnly dateOnly
            ? string.Empty
            : dateOnly.ToString(CultureInfo.InvariantCulture);
    }
}
