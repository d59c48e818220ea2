namespace GallaTor.Winforms.Krypton.Controls
{
    using GallaTor.Extensions;
    using ComponentFactory.Krypton.Toolkit;
    using System;
    using System.ComponentModel;
    using System.Diagnostics.CodeAnalysis;
    using System.Windows.Forms;

    /// <summary>
    /// Sélectioneur de date
    /// </summary>
    [Designer(typeof(Design.DateSelectorDesigner))]
    [DefaultEvent(nameof(DateSelector.ValueChanged))]
    public class DateSelector : KryptonDateTimePicker
    {
        public DateSelector() : base()
        {
            // Delete clears the date by default.
            ClearOnDeletePressed = true;
        }

        #region Gestion du KeyDown, KeyUp et Drop pour le ReadOnly

        /// <summary>
        /// Test sur la touche DELETE remettre à null
        /// </summary>
        /// <param name="e"></param>
        [SuppressMessage(
            "Reliability",
            "CA2000:Dispose objects before losing scope",
            Justification = "<En attente>"
        )]
        protected override void OnKeyUp(KeyEventArgs e)
        {
            e.ThrowIfNull(nameof(e));

            // The base handler runs first, so KeyUp subscribers still see the key even in
            // read-only mode.
            base.OnKeyUp(e);

            // Si lecture seule, interdire
            if (ReadOnly)
            {
                return;
            }

            // Reset to no-value
            if (ClearOnDeletePressed && e.KeyCode == Keys.Delete)
            {
                // Unchecking the picker is what represents "no date". When not read-only, it
                // happens on a Delete release if ClearOnDeletePressed is set.
                Checked = false;
            }
        }

        /// <summary>
        /// Empêche la modification du sélectionneur de date
        /// </summary>
        /// <param name="e"></param>
        [SuppressMessage(
            "Reliability",
            "CA2000:RetVal du paramètre crées et pas détruits",
            Justification = "Teste"
        )]
        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (e is null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            // Subscribers still receive KeyDown. Only the key press that would reach the text is
            // suppressed afterwards.
            base.OnKeyDown(e);

            // Si ReadOnly, on bloque toutes les touches
            if (ReadOnly)
            {
                // On supprime forcement l'entée pour empêcher les touches d'entrer dans le champs texte
                e.SuppressKeyPress = true;
            }
        }

        /// <summary>
        /// Suppression du déroulement du calendrier
        /// </summary>
        /// <param name="e"></param>
        [SuppressMessage(
            "Reliability",
            "CA2000:RetVal du paramètre crées et pas détruits",
            Justification = "Teste"
        )]
        protected override void OnDropDown(DateTimePickerDropArgs e)
        {
            if (e is null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            base.OnDropDown(e);

            // Cancel is assigned, not combined. In read-only mode the calendar never opens;
            // otherwise, a Cancel set by a handler during base.OnDropDown is cleared.
            e.Cancel = ReadOnly;
        }

        #endregion Gestion du KeyDown, KeyUp et Drop pour le ReadOnly

        #region Propriétés (externe et interne)

        /// <summary>
        /// Choix si DEL remet à null
        /// </summary>
        [Browsable(true)]
        [Category("Gestion de la date")]
        [DefaultValue(true)]
        [Bindable(false)]
        public bool ClearOnDeletePressed { get; set; }

        /// <summary>
        /// Emepcher la modification du sélectionneur de date
        /// </summary>
        [Browsable(true)]
        [Category("Apparence de la date")]
        [DefaultValue(false)]
        [Bindable(false)]
        public bool ReadOnly { get; set; }

        #endregion Propriétés (externe et interne)
    }
}
