namespace GallaTor.Winforms.Krypton.Controls
{
    using ComponentFactory.Krypton.Toolkit;
    using System;
    using System.Diagnostics.CodeAnalysis;
    using System.Drawing;
    using System.Windows.Forms;
    using System.Windows.Forms.VisualStyles;

    /// <summary>
    /// Cellule Bouton supportant le swap d'état "Button"/"TextBox".
    /// </summary>
    public sealed class DataGridViewEnhancedButtonCell : KryptonDataGridViewButtonCell
    {
        /// <summary>
        /// Both flags start true, so a new cell paints and behaves like a plain Krypton button cell
        /// until a caller turns them off.
        /// </summary>
        public DataGridViewEnhancedButtonCell() : base()
        {
            Enabled = true;
            ButtonVisible = true;
        }

        #region Surcharges

        /// <summary>
        /// Créer une copie de la cellule.
        /// </summary>
        /// <returns></returns>
        [SuppressMessage(
            "Maintainability",
            "CA1502:Avoid excessive complexity",
            Justification = "Nécessaire pour la générication de la cellule."
        )]
        public override object Clone() {
            // The grid builds row cells by cloning the column's CellTemplate. Both flags must be
            // copied here, or every new row would fall back to the constructor defaults.
            DataGridViewEnhancedButtonCell result = (DataGridViewEnhancedButtonCell)base.Clone();
            result.Enabled = Enabled;
            result.ButtonVisible = ButtonVisible;
            return result;
        }

        /// <summary>
        /// Dessine la cellule en fonction de son état.
        /// </summary>
        /// <param name="graphics"></param>
        /// <param name="clipBounds"></param>
        /// <param name="cellBounds"></param>
        /// <param name="rowIndex"></param>
        /// <param name="elementState"></param>
        /// <param name="value"></param>
        /// <param name="formattedValue"></param>
        /// <param name="errorText"></param>
        /// <param name="cellStyle"></param>
        /// <param name="advancedBorderStyle"></param>
        /// <param name="paintParts"></param>
        [SuppressMessage(
            "Maintainability",
            "CA1502:Avoid excessive complexity",
            Justification = "Nécessaire pour la générication de la cellule."
        )]
        protected override void Paint(
            Graphics graphics,
            Rectangle clipBounds,
            Rectangle cellBounds,
            int rowIndex,
            DataGridViewElementStates elementState,
            object value,
            object formattedValue,
            string errorText,
            DataGridViewCellStyle cellStyle,
            DataGridViewAdvancedBorderStyle advancedBorderStyle,
            DataGridViewPaintParts paintParts
        )
        {
            if (graphics is null)
            {
                throw new ArgumentNullException(nameof(graphics));
            }

            if (cellStyle is null)
            {
                throw new ArgumentNullException(nameof(cellStyle));
            }

            // An empty rectangle at the origin is treated as a missing argument, the same way as a
            // null graphics or style.
            if (cellBounds == default)
            {
                throw new ArgumentNullException(nameof(cellBounds));
            }

            // Si il n'y a pas de bouton, peindre sans Enabled (ne dessine plus le bouton, seulement les bordures et fond)
            if (ButtonVisible == false)
            {
                // Only the background and border parts the grid asked for are kept,
                // and Enabled is not looked at on this path.
                base.Paint(
                    graphics,
                    clipBounds,
                    cellBounds,
                    rowIndex,
                    elementState,
                    value,
                    formattedValue,
                    errorText,
                    cellStyle,
                    advancedBorderStyle,
                    paintParts & (DataGridViewPaintParts.Background | DataGridViewPaintParts.Border)
                );
                // Returning here keeps the disabled drawing below from running for a hidden
                // button.
                return;
            }

            // Si il n'est pas Enabled, on le redéssine
            if (Enabled == false)
            {
                // Background
                if ((paintParts & DataGridViewPaintParts.Background) == DataGridViewPaintParts.Background)
                {
                    // The background is filled by hand because base.Paint is never called for a
                    // disabled cell.
                    using (SolidBrush cellBackground = new(cellStyle.BackColor))
                    {
                        graphics.FillRectangle(cellBackground, cellBounds);
                    }
                }

                // Border
                if ((paintParts & DataGridViewPaintParts.Border) == DataGridViewPaintParts.Border)
                {
                    // Each part is drawn only when the grid asked for it, the same as in the base
                    // painting.
                    PaintBorder(graphics, clipBounds, cellBounds, cellStyle, advancedBorderStyle);
                }

                // Zone du bouton
                Rectangle buttonArea = cellBounds;
                // The button rectangle is shifted by the border widths for this border style, so
                // the button starts past the left and top borders painted above.
                Rectangle buttonAdjustment = BorderWidths(advancedBorderStyle);
                buttonArea.X += buttonAdjustment.X;
                buttonArea.Y += buttonAdjustment.Y;
                buttonArea.Height -= buttonAdjustment.Height;
                buttonArea.Width -= buttonAdjustment.Width;

                // Peindre dans un état visible mais non cliquable
                ButtonRenderer.DrawButton(graphics, buttonArea, PushButtonState.Disabled);

                // Text
                if (formattedValue is string cellText)
                {
                    // Only a string formatted value is drawn, using the grid font in the system
                    // grey. Any other value leaves the disabled button without a caption.
                    TextRenderer.DrawText(
                        graphics,
                        cellText,
                        DataGridView.Font,
                        buttonArea,
                        SystemColors.GrayText
                    );
                }

                // Skipping base.Paint means the base class draws no focus, selection or error icon
                // for a disabled cell.
                return;
            }

            // Si non, on laisse les choses suivre le cours normal
            base.Paint(
                graphics,
                clipBounds,
                cellBounds,
                rowIndex,
                elementState,
                value,
                formattedValue,
                errorText,
                cellStyle,
                advancedBorderStyle,
                paintParts
            );
        }

        #endregion Surcharges

        #region Propriétés

        /// <summary>
        /// Est la cellule active(visible, cliquable).
        /// </summary>
        public bool Enabled { get; set; }

        /// <summary>
        /// Est-ce que le bouton est visible. Désactiver permet de selectionner la case sans voir le bouton.
        /// </summary>
        public bool ButtonVisible { get; set; }

        #endregion Propriétés
    }
}
