/*
 * Value kind used for sorting: NonDefini is zero, then String, DateTime, Boolean, Char and the
 * integer and floating types up to Decimal.
 */
namespace GallaTor.Objets.Core
{
    public enum SortType
    {
        NonDefini = 0,
        String = 1,
        DateTime = 2,
        Boolean = 3,
        Char = 4,
        SByte = 5,
        Byte = 6,
        Int16 = 7,
        Int32 = 8,
        Int64 = 9,
        UInt16 = 10,
        UInt32 = 11,
        UInt64 = 12,
        Single = 13,
        Double = 14,
        Decimal = 15
    }
}
