/*
 * Collection of DateComboItem entries built on ComboItemCollection, with false passed to the base
 * by both constructors. The Add overloads wrap an id, a description and an optional model into a
 * DateComboItem and hand it to InnerAdd.
 */
#nullable enable

using System;
using System.Collections.Generic;

using GallaTor.UI.Core;


namespace GallaTor.UI.Specialized;


/// <summary>
/// Collection d'éléments pour les combo box DateTime
/// </summary>
#pragma warning disable CA1010 // Generic interface should also be implemented
public sealed class DateComboItemCollection
  : ComboItemCollection<DateTime, string, DateComboItem>
#pragma warning restore CA1010 // Generic interface should also be implemented
  {
  #region Ctors

  /// <summary>
  /// Constructeur sans argument
  /// </summary>
  public DateComboItemCollection()
    : base(false)
    {
    }


  public DateComboItemCollection(IEnumerable<DateComboItem> items)
    : base(false, items)
    {
    }
  #endregion Ctors


  #region Methods

  public void Add(DateTime id, string description)
    {
    // The target-typed new resolves to the two-argument DateComboItem constructor, so the stored
    // item has a null model.
    this.InnerAdd(new(id, description));
    }


  public void Add(DateTime id, string description, object model)
    {
    this.InnerAdd(new DateComboItem(id, description, model));
    }
  #endregion Methods
  }
