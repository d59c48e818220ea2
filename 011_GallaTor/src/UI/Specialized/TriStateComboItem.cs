/*
 * Combo box item keyed by a TriState with a string description, passing the id, the description
 * and a model to ComboItem.
 */
#pragma warning disable CS8600 // Converting null literal or possible null value to non-nullable type.
#pragma warning disable CS8604 // Possible null reference argument for parameter.


using GallaTor.Objets.Core;
using GallaTor.UI.Core;


namespace GallaTor.UI.Specialized;


/// <summary>
/// Utilitaire pour les combo box TriState
/// </summary>
public sealed class TriStateComboItem
  : ComboItem<TriState, string>
  {
  /// <summary>
  /// Unlike the other specialised items, this constructor stores the TriState id itself as the
  /// model rather than null.
  /// </summary>
  public TriStateComboItem(TriState id, string description)
    : base(id, description, id)
    {
    }


  public TriStateComboItem(TriState id, string description, object model)
    : base(id, description, model)
    {
    }
  }
