/*
 * Base for strongly typed keys wrapping a Guid: equality, hashing and text form all come from the
 * wrapped value, so two keys of the same derived type holding equal Guids are equal.
 */
using GallaTor.Domain.DataModels;

namespace GallaTor.Domain.StrongIds
{
  public abstract class GuidKey<TSelf> : IEquatable<TSelf>, IDataModelKey
    where TSelf : GuidKey<TSelf>
  {
    protected GuidKey(Guid value)
    {
      Value = value;
    }

    /// <summary>
    /// The parameterless form holds Guid.Empty, which IsNone reports as the no-key state.
    /// </summary>
    protected GuidKey()
    {
      Value = Guid.Empty;
    }

    public bool IsNone => Value.Equals(Guid.Empty);

    protected Guid Value { get; }

    public static bool operator ==(GuidKey<TSelf>? left, GuidKey<TSelf>? right)
    {
      if (ReferenceEquals(left, right))
      {
        return true;
      }
      if (left is null)
      {
        return false;
      }
      if (right is null)
      {
        return false;
      }
      return left.Equals((TSelf)right);
    }
    public static bool operator !=(GuidKey<TSelf>? left, GuidKey<TSelf>? right)
    {
      return !(left == right);
    }
    public bool Equals(TSelf? other)
    {
      return other is not null && Value == other.Value;
    }
    /// <summary>
    /// An object of any other type fails the as-cast and yields false.
    /// </summary>
    public override bool Equals(object? obj)
    {
      return Equals(obj as TSelf);
    }
    public override int GetHashCode()
    {
      return Value.GetHashCode();
    }
    public override string ToString()
    {
      return Value.ToString();
    }
  }
}
