/*
 * Collection of IntegerComboItem entries over ComboItemCollection, with false passed to the base
 * by both constructors. The Add overloads turn an int id, a description and an optional model into
 * an IntegerComboItem and add it through InnerAdd.
 */
using System.Collections.Generic;

using GallaTor.UI.Core;


namespace GallaTor.UI.Specialized;


/// <summary>
/// Collection d'éléments pour les combo box int
/// </summary>
#pragma warning disable CA1010 // Generic interface should also be implemented
public sealed class IntegerComboItemCollection
  : ComboItemCollection<int, string, IntegerComboItem>
#pragma warning restore CA1010 // Generic interface should also be implemented
  {
  #region Ctors

  /// <summary>
  /// Constructeur sans argument
  /// </summary>
  public IntegerComboItemCollection()
    : base(false)
    {
    }

  public IntegerComboItemCollection(IEnumerable<IntegerComboItem> items)
    : base(false, items)
    {
    }
  #endregion Ctors


  #region Methods

  public void Add(int id, string description)
    {
    // The target-typed new picks the two-argument IntegerComboItem constructor, so the model is
    // null.
    this.InnerAdd(new(id, description));
    }


  public void Add(int id, string description, object? model)
    {
    this.InnerAdd(new IntegerComboItem(id, description, model));
    }
  #endregion Methods
  }
