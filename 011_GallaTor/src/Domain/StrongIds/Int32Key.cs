using System.Globalization;

using GallaTor.Domain.DataModels;

namespace GallaTor.Domain.StrongIds
{
  /// <summary>
  /// Strongly typed integer key. Explicit values must be positive; the parameterless constructor
  /// gives 0, which means "no key".
  /// </summary>
  public abstract class Int32Key<TSelf> : IEquatable<TSelf>, IDataModelKey where TSelf : Int32Key<TSelf>
  {
    protected Int32Key(int value)
    {
      // Zero and negative values are reserved or invalid, so the only way to get IsNone is the
      // parameterless constructor.
      if (value <= 0)
      {
        throw new ArgumentException("« value » ne peut être inférieur ou égal à 0.", nameof(value));
      }
      Value = value;
    }

    protected Int32Key()
    {
      Value = 0;
    }

    public bool IsNone => Value.Equals(0);

    protected int Value { get; }

    public static bool operator ==(Int32Key<TSelf>? left, Int32Key<TSelf>? right)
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

      // Equality compares only Value within the same TSelf type.
      return left.Equals((TSelf)right);
    }
    public static bool operator !=(Int32Key<TSelf>? left, Int32Key<TSelf>? right)
    {
      return !(left == right);
    }
    public bool Equals(TSelf? other)
    {
      return other is not null && Value == other.Value;
    }
    public override bool Equals(object? obj)
    {
      return Equals(obj as TSelf);
    }
    /// <summary>
    /// Calcule et retourne le code de hachage pour l'objet actuel.
    /// </summary>
    /// <returns>Un entier représentant le code de hachage de cet objet.</returns>
    public override int GetHashCode()
    {
      return Value.GetHashCode();
    }
    /// <summary>
    /// Retourne une représentation sous forme de chaîne de caractères de l'objet actuel.
    /// </summary>
    /// <returns>Une chaîne de caractères représentant l'objet actuel.</returns>
    public override string ToString()
    {
      return Value.ToString(CultureInfo.InvariantCulture);
    }
  }
}
