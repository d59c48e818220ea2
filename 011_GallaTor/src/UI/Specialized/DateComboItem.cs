/*
 * Combo box item keyed by a DateTime with a string description; the two-argument constructor
 * forwards to ComboItem with a null model.
 */
#nullable enable

using System;

using GallaTor.UI.Core;


namespace GallaTor.UI.Specialized;


/// <summary>
/// Classe utilitaire pour les combo box DateTime
/// </summary>
public sealed class DateComboItem
  : ComboItem<DateTime, string>
  {
  #region Ctors

  public DateComboItem(DateTime id, string description)
    : base(id, description, null)
    {
    }


  public DateComboItem(DateTime id, string description, object? model)
    : base(id, description, model)
    {
    }
  #endregion Ctors
  }
