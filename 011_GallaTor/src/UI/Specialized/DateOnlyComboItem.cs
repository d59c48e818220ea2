/*
 * Combo box item keyed by a DateOnly with a string description; the two-argument constructor
 * forwards to ComboItem with a null model.
 */
#nullable enable

using System;

using GallaTor.UI.Core;


namespace GallaTor.UI.Specialized;


/// <summary>
/// Classe utilitaire pour les combo box DateOnly
/// </summary>
public sealed class DateOnlyComboItem
  : ComboItem<DateOnly, string>
  {
  #region Ctors

  public DateOnlyComboItem(DateOnly id, string description)
    : base(id, description, null)
    {
    }


  public DateOnlyComboItem(DateOnly id, string description, object? model)
    : base(id, description, model)
    {
    }
  #endregion Ctors
  }
