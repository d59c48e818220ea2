/*
 * Wraps a database version number as a value type whose default instance means "not set". The
 * constructor stores the given value plus one, and Value subtracts one again, so an uninitialised
 * struct (field zero) reads as -1. Equality, hashing, ordering and the integer comparisons all use
 * that shifted number, and the + and - operators refuse to start from an unset version.
 */
namespace GallaTor.Data
{
    using System;
    using GallaTor.Extensions;

    [Serializable]
    public struct DBVersion : IEquatable<DBVersion>
    {
        /// <summary>
        /// What Value returns when the stored field is zero, as in default(DBVersion).
        /// </summary>
        private const int VERSION_NOT_SET = -1;

        private int _version;

        public DBVersion(int value)
        {
            // Only non-negative versions are accepted, so -1 stays reserved for "not set"; e.g.
            // new DBVersion(4) stores 5 and Value reads 4.
            if (value < 0)
            {
                throw new InvalidOperationException(CB_Data.DBVersion_New_InvalidOperationException);
            }

            // Add for equality right off the bat
            this._version = value + 1;
        }

        public int Value
        {
            // Subtract for equality everywhere else
            get
            {
                return this._version - 1;
            }
        }

        public bool IsSet
        {
            get
            {
                // True for any Value of 0 or more; default(DBVersion) gives -1 and is false.
                return this.Value > VERSION_NOT_SET;
            }
        }

        public override string ToString()
        {
            if (!this.IsSet)
            {
                return "N/A";
            }
            else
            {
                return this.Value.ToNumberInvariantString();
            }
        }

        public override int GetHashCode()
        {
            // Hashing the stored field agrees with Equals, because equal Values always mean equal
            // stored fields.
            return this._version.GetHashCode();
        }

        public override bool Equals(object obj)
        {
            if (obj is DBVersion)
            {
                return this.Equals((DBVersion)obj);
            }
            else
            {
                return false;
            }
        }

        public bool Equals(DBVersion other)
        {
            return this.Value == other.Value;
        }

        // Incrementing/decrementing is its own logic

        public void Add(int other)
        {
            // The step goes straight onto the stored field, which keeps the offset of one; e.g.
            // Value 2 plus 3 becomes Value 5.
            this._version += other; // Already correct for equality, just do what we normally do
        }

        public static DBVersion operator +(DBVersion vers, int number)
        {
            // Compares through the DBVersion equality operator, so adding to an unset version
            // throws. Since vers is a copy, the caller's original is untouched and only the
            // returned value changes.
            if (vers == default(DBVersion))
            {
                throw new ArgumentNullException("vers");
            }

            vers.Add(number);
            return vers;
        }

        public void Subtract(int other)
        {
            // Keeps Value from falling below zero: Value 3 minus 3 gives 0, minus 4 throws.
            if (this.Value < other)
            {
                throw new InvalidOperationException(CB_Data.DBVersion_New_InvalidOperationException);
            }

            this._version -= other;
        }

        public static DBVersion operator -(DBVersion vers, int number)
        {
            // Same unset check as the + operator; the change applies to the copy that is returned.
            if (vers == default(DBVersion))
            {
                throw new ArgumentNullException("vers");
            }

            vers.Subtract(number);
            return vers;
        }

        // Comparisons
        public int Compare(DBVersion other)
        {
            // Unset versions order before every set version because they compare as -1.
            return this.Value.CompareTo(other.Value);
        }

        public static bool operator ==(DBVersion vers1, DBVersion vers2)
        {
            return vers1.Equals(vers2);
        }

        public static bool operator !=(DBVersion vers1, DBVersion vers2)
        {
            return !(vers1.Equals(vers2));
        }

        public static bool operator <(DBVersion vers1, DBVersion vers2)
        {
            return vers1.Value < vers2.Value;
        }

        public static bool operator >(DBVersion vers1, DBVersion vers2)
        {
            return vers1.Value > vers2.Value;
        }

        public static bool operator <=(DBVersion vers1, DBVersion vers2)
        {
            return vers1.Value <= vers2.Value;
        }

        public static bool operator >=(DBVersion vers1, DBVersion vers2)
        {
            return vers1.Value >= vers2.Value;
        }

        // Integer comparisons
        public int Compare(int other)
        {
            return this.Value.CompareTo(other);
        }

        public static bool operator ==(DBVersion obj1, int obj2)
        {
            // An unset version equals -1 here and counts as below 0 in the ordering operators that
            // follow.
            return obj1.Value == obj2;
        }

        public static bool operator !=(DBVersion obj1, int obj2)
        {
            return !(obj1 == obj2);
        }

        public static bool operator <(DBVersion vers, int number)
        {
            return vers.Value < number;
        }

        public static bool operator >(DBVersion vers, int number)
        {
            return vers.Value > number;
        }

        public static bool operator <=(DBVersion vers, int number)
        {
            return vers.Value <= number;
        }

        public static bool operator >=(DBVersion vers, int number)
        {
            return vers.Value >= number;
        }
    }
}
