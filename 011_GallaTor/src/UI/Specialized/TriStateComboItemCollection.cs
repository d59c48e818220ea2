/*
 * Collection of TriStateComboItem entries over ComboItemCollection, with false passed to the base
 * by both constructors. Fill adds two or three value/label pairs in the order given, each built
 * with the two-argument item constructor.
 */
using System.Collections.Generic;

using GallaTor.Objets.Core;
using GallaTor.UI.Core;


namespace GallaTor.UI.Specialized;


/// <summary>
/// Collection d'éléments pour les combo box Tristate
/// </summary>
#pragma warning disable CA1010 // Generic interface should also be implemented
public sealed class TriStateComboItemCollection
  : ComboItemCollection<TriState, string, TriStateComboItem>
#pragma warning restore CA1010 // Generic interface should also be implemented
  {
  #region Ctors

  /// <summary>
  /// Constructeur sans argument
  /// </summary>
  public TriStateComboItemCollection()
    : base(false)
    {
    }


  public TriStateComboItemCollection(IEnumerable<TriStateComboItem> items)
    : base(false, items)
    {
    }
  #endregion Ctors


  #region Methods

  public void Fill(TriState val1, string lib1, TriState val2, string lib2)
    {
    // Each item made here carries its TriState value as its model, because the two-argument
    // TriStateComboItem constructor does that.
    this.InnerAdd(new(val1, lib1));
    this.InnerAdd(new(val2, lib2));
    }


  public void Fill(TriState val1, string lib1, TriState val2, string lib2, TriState val3, string lib3)
    {
    // Reusing the two-pair overload keeps the order val1, val2, then val3.
    this.Fill(val1, lib1, val2, lib2);
    this.InnerAdd(new(val3, lib3));
    }
  #endregion Methods
  }
