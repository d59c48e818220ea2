using GallaTor.UI.Core;


namespace GallaTor.UI.Specialized;


/// <summary>
/// Classe utilitaire pour les combo box int
/// </summary>
public sealed class IntegerComboItem
  : ComboItem<int, string>
  {
  /// <summary>
  /// Item with no attached model.
  /// </summary>
  public IntegerComboItem(int id, string description)
    : base(id, description, null)
    {
    }


  public IntegerComboItem(int id, string description, object? model)
    : base(id, description, model)
    {
    }
  }
