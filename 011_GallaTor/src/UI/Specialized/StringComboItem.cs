using GallaTor.UI.Core;


namespace GallaTor.UI.Specialized;


/// <summary>
/// Classe utilitaire pour les combo box string
/// </summary>
public sealed class StringComboItem
  : ComboItem<string, string>
  {
  #region Ctors

  /// <summary>
  /// Item with no attached model.
  /// </summary>
  public StringComboItem(string id, string description)
    : base(id, description, null)
    {
    }


  public StringComboItem(string id, string description, object? model)
    : base(id, description, model)
    {
    }
  #endregion Ctors
  }
