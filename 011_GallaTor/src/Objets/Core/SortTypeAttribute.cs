/*
 * Attribute that records on a property which SortType applies, and optionally the name of another
 * property to sort by instead.
 */
using GallaTor.Collections.Generic;

namespace GallaTor.Objets.Core;

/// <summary>
///     Spécifie le type de tri associé à la propriété.
/// </summary>
[AttributeUsage(AttributeTargets.Property)]
public sealed class SortTypeAttribute : Attribute
{
    /// <summary>
    /// Passes string.Empty, so OverridePropertyName is empty rather than null when no override is
    /// given.
    /// </summary>
    public SortTypeAttribute(SortType sortType)
        : this(sortType, string.Empty)
    {
    }

    public SortTypeAttribute(SortType sortType, string overridePropertyName)
    {
        this.SortType = sortType;
        this.OverridePropertyName = overridePropertyName;
    }

    public SortType SortType { get; private set; }

    public string OverridePropertyName { get; private set; }
}
