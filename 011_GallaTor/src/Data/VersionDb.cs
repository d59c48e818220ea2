/*
 * Wraps an integer database version with value equality, ordering operators against other versions
 * or plain ints, and arithmetic. Public construction rejects negatives, while None holds -1
 * through the private constructor. The + and - operators build new instances, whereas Add and
 * Subtract change the instance they are called on.
 */
using System;
using System.Globalization;
using GallaTor.Domain.DataModels;

namespace GallaTor.Data;

public sealed class VersionDb : IDataModelKey, IEquatable<VersionDb>
{
    /// <summary>
    /// Marks None; ToString shows it as "N/A".
    /// </summary>
    private const int NONE = -1;
    private int _version;

    public VersionDb(int version)
        : this(version, false)
    {
    }

    private VersionDb(int version, bool allowNegatives)
    {
        // new VersionDb(-1) throws ArgumentException; only the private path with allowNegatives
        // set can hold a negative.
        if (version < 0 & !allowNegatives)
        {
            throw new ArgumentException(CB_Data.VersionDb_New_InvalidOperationException);
        }

        _version = version;
    }

    /// <summary>
    /// Each read creates a new instance, so comparisons with None rely on value equality, never on
    /// reference.
    /// </summary>
    public static VersionDb None => new(NONE, true);

    #region Surcharges d'opérateurs

    /// <summary>
    /// Two nulls are equal, one null is unequal, and otherwise the wrapped numbers decide.
    /// </summary>
    public static bool operator ==(VersionDb? obj1, VersionDb? obj2)
    {
        if (ReferenceEquals(obj1, obj2))
        {
            return true;
        }

        if (obj1 is null)
        {
            return false;
        }

        if (obj2 is null)
        {
            return false;
        }

        return obj1.Equals(obj2);
    }

    public static bool operator ==(VersionDb? obj1, int obj2) => obj1!._version == obj2;

    public static bool operator !=(VersionDb? obj1, VersionDb? obj2) => !(obj1 == obj2);

    public static bool operator !=(VersionDb? obj1, int obj2) => !(obj1 == obj2);

    public static bool operator <(VersionDb vers1, VersionDb vers2) => vers1._version < vers2._version;

    public static bool operator <(VersionDb vers, int number) => vers._version < number;

    public static bool operator <=(VersionDb vers1, VersionDb vers2) => vers1._version <= vers2._version;

    public static bool operator <=(VersionDb vers, int number) => vers._version <= number;

    public static bool operator >(VersionDb vers1, VersionDb vers2) => vers1._version > vers2._version;

    public static bool operator >(VersionDb vers, int number) => vers._version > number;

    public static bool operator >=(VersionDb vers1, VersionDb vers2) => vers1._version >= vers2._version;

    public static bool operator >=(VersionDb vers, int number) => vers._version >= number;

    /// <summary>
    /// None is refused, but the copy allows negatives and Add has no check: new VersionDb(3) + 2
    /// gives 5, and new VersionDb(0) + (-1) gives -1, which equals None.
    /// </summary>
    public static VersionDb operator +(VersionDb vers, int number)
    {
        if (vers == VersionDb.None)
        {
            throw new ArgumentNullException(nameof(vers));
        }

        var result = new VersionDb(vers._version, true);
        result.Add(number);
        return result;
    }

    /// <summary>
    /// Subtract refuses to go below the current value's floor: 3 - 3 gives 0, 3 - 4 throws
    /// InvalidOperationException, and 3 - (-2) gives 5.
    /// </summary>
    public static VersionDb operator -(VersionDb vers, int number)
    {
        if (vers == VersionDb.None)
        {
            throw new ArgumentNullException(nameof(vers));
        }

        var result = new VersionDb(vers._version, true);
        result.Subtract(number);
        return result;
    }

    #endregion

    #region Méthodes

    public bool Equals(VersionDb? other)
    {
        if (other is null)
        {
            return false;
        }

        return _version == other._version;
    }

    /// <summary>
    /// Mutates the instance; since GetHashCode follows _version, changing an instance already used
    /// as a hash key makes it unfindable.
    /// </summary>
    public void Add(int other) => _version += other;

    public void Subtract(int other)
    {
        if (_version < other)
        {
            throw new InvalidOperationException(CB_Data.VersionDb_New_InvalidOperationException);
        }

        _version -= other;
    }

    /// <summary>
    /// Returns the result of int.CompareTo: negative, zero or positive.
    /// </summary>
    public int Compare(VersionDb other) => _version.CompareTo(other._version);

    public int Compare(int other) => _version.CompareTo(other);

    #endregion

    #region Surcharges

    public override bool Equals(object? obj) => Equals(obj as VersionDb);

    public override int GetHashCode() => _version.GetHashCode();

    public override string ToString()
    {
        if (_version != NONE)
        {
            return _version.ToString(CultureInfo.InvariantCulture);
        }

        return "N/A";
    }

    #endregion

    #region Public methods

    /// <summary>
    /// Returns the version number as an integer
    /// </summary>
    public int ToInt() => _version;

    #endregion
}
