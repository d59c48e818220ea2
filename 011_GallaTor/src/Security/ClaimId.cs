namespace GallaTor.Security;

/// <summary>
///     Represente l'identifiant d'un claim (ex: IdGroup, IdContact, IdEnvironnement).
/// </summary>
public sealed class ClaimId : IEquatable<ClaimId>
{
    /// <summary>
    /// Only null and "" are rejected; whitespace-only identifiers are accepted.
    /// </summary>
    public ClaimId(string id)
    {
        if (string.IsNullOrEmpty(id))
        {
            throw new ArgumentException("« id » ne peut être une chaine vide.", nameof(id));
        }

        this.CId = id;
    }

    public string CId { get; private set; }

    public static bool operator ==(ClaimId? obj1, ClaimId obj2)
    {
        // This also returns true when both sides are null.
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

    public static bool operator !=(ClaimId? obj1, ClaimId obj2) => !(obj1 == obj2);

    /// <summary>
    ///     Détermine si deux instances sont égales.
    /// </summary>
    /// <param name="other">L'instance à comparer avec l'instance courante.</param>
    /// <returns>True si les deux instances sont égales, False sinon.</returns>
    public bool Equals(ClaimId? other)
    {
        if (other is null)
        {
            return false;
        }

        // Ordinal, case-sensitive comparison, so "A1" and "a1" are different claims.
        return CId == other.CId;
    }

    /// <summary>
    ///     Détermine si deux instances sont égales.
    /// </summary>
    /// <param name="obj">L'instance à comparer avec l'instance courante.</param>
    /// <returns>True si les deux instances sont égales, False sinon.</returns>
    public override bool Equals(object? obj) => this.Equals(obj as ClaimId);

    /// <summary>
    ///     Obtient le hash code pour cette instance.
    /// </summary>
    /// <returns>Hash code pour cette instance.</returns>
    public override int GetHashCode() => CId.GetHashCode();

    /// <summary>
    ///     Retourne une represenation en chaîne de caractères de l'instance courante.
    /// </summary>
    public override string ToString() => CId;
}
