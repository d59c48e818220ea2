/*
 * Collection of DateOnlyComboItem entries on top of ComboItemCollection, with false passed to the
 * base by both constructors. Each Add overload builds a DateOnlyComboItem from its arguments and
 * passes it to InnerAdd, so callers never construct items themselves.
 */
#nullable enable

using System;
using System.Collections.Generic;

using GallaTor.UI.Core;


namespace GallaTor.UI.Specialized;


/// <summary>
/// Collection d'éléments pour les combo box DateOnly
/// </summary>
#pragma warning disable CA1010 // Generic interface should also be implemented
public sealed class DateOnlyComboItemCollection
  : ComboItemCollection<DateOnly, string, DateOnlyComboItem>
#pragma warning restore CA1010 // Generic interface should also be implemented
  {
  #region Ctors

  /// <summary>
  /// Constructeur sans argument
  /// </summary>
  public DateOnlyComboItemCollection()
    : base(false)
    {
    }


  public DateOnlyComboItemCollection(IEnumerable<DateOnlyComboItem> items)
    : base(false, items)
    {
    }
  #endregion Ctors


  #region Methods

  public void Add(DateOnly id, string description)
    {
    // The target-typed new calls the two-argument DateOnlyComboItem constructor, which leaves the
    // item's model null.
    this.InnerAdd(new(id, description));
    }


  public void Add(DateOnly id, string description, object model)
    {
    this.InnerAdd(new DateOnlyComboItem(id, description, model));
    }
  #endregion Methods
  }
