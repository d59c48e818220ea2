namespace GallaTor.Winforms.Krypton.Controls
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Design;
    using System.Globalization;
    using System.Windows.Forms;

    /// <summary>
    /// Represents the DataGridViewCell control used to symbolize DataGridViewDecimalTextBoxColumn columns.
    /// </summary>
    public class DataGridViewDecimalTextBoxCell : DataGridViewTextBoxCell
    {
        /// <summary>
        /// Defaults are Int32 limits so the [DefaultValue] attributes on MinimumValue and
        /// MaximumValue can name the same constants; the decimal range itself is wider.
        /// </summary>
        internal const int DATAGRIDVIEWDECIMALTEXTBOXCELL_DEFAULTMINIMUMVALUE = Int32.MinValue;
        internal const int DATAGRIDVIEWDECIMALTEXTBOXCELL_DEFAULTMAXIMUMVALUE = Int32.MaxValue;
        internal const bool DATAGRIDVIEWDECIMALTEXTBOXCELL_DEFAULTSHOWZERO = true;
        /// <summary>
        /// -1 means no limit on the number of decimals; the same sentinel is used for MaxLength.
        /// </summary>
        internal const int DATAGRIDVIEWDECIMALTEXTBOXCELL_DEFAULTMAXIMUMDECIMALES = -1;
        internal const int DATAGRIDVIEWDECIMALTEXTBOXCELL_DEFAULTMAXLENGTH = -1;

        /// <summary>
        /// These fields hold the settings for this cell; while it is being edited, the Set* methods
        /// also push them to the editing control.
        /// </summary>
        private decimal _valeurMin, _valeurMax;
        private bool _showZero;
        private int _nbMaxDecimales;
        private int _maxLength;

        private static readonly Type _defaultEditType = typeof(DataGridViewDecimalTextBoxEditingControl);
        private static readonly Type _defaultValueType = typeof(Decimal);

        /// <summary>
        /// Fabrique une instance de <see cref="GallaTor.Winforms.Krypton.Controls.DataGridViewDecimalTextBoxCell"/>.
        /// </summary>
        public DataGridViewDecimalTextBoxCell()
        {
            // Each setter compares against the field, which starts at its type default, so a
            // default of 0 or false would skip the Set* call; here every constant differs from the
            // field's starting value.
            MinimumValue = DATAGRIDVIEWDECIMALTEXTBOXCELL_DEFAULTMINIMUMVALUE;
            MaximumValue = DATAGRIDVIEWDECIMALTEXTBOXCELL_DEFAULTMAXIMUMVALUE;
            ShowZero = DATAGRIDVIEWDECIMALTEXTBOXCELL_DEFAULTSHOWZERO;
            MaximumDecimales = DATAGRIDVIEWDECIMALTEXTBOXCELL_DEFAULTMAXIMUMDECIMALES;
            MaxLength = DATAGRIDVIEWDECIMALTEXTBOXCELL_DEFAULTMAXLENGTH;
        }

        /// <summary>
        /// Obtient ou définit la valeur minimale autorisée.
        /// </summary>
        [DefaultValue(Int32.MinValue)]
        public decimal MinimumValue
        {
            get { return _valeurMin; }
            set
            {
                // The equality guard avoids redrawing or refreshing the grid when the value is
                // assigned again unchanged.
                if (_valeurMin != value)
                {
                    // RowIndex is -1 for a shared or template cell, and then SetMinimumValue
                    // leaves the editing control untouched.
                    SetMinimumValue(RowIndex, value);
                    OnCommonChange();
                }
            }
        }

        /// <summary>
        /// Obtient ou définit la valeur maximale autorisée.
        /// </summary>
        [DefaultValue(Int32.MaxValue)]
        public decimal MaximumValue
        {
            get { return _valeurMax; }
            set
            {
                if (_valeurMax != value)
                {
                    SetMaximumValue(RowIndex, value);
                    OnCommonChange();
                }
            }
        }

        /// <summary>
        /// Obtient ou définit le nombre maximum de décimal autorisé (-1 = Pas de limite).
        /// </summary>
        [DefaultValue(-1)]
        public int MaximumDecimales
        {
            get { return _nbMaxDecimales; }
            set
            {
                if (_nbMaxDecimales != value)
                {
                    SetMaximumDecimales(RowIndex, value);
                    OnCommonChange();
                }
            }
        }

        /// <summary>
        /// Obtient ou définit si doit on afficher des 0.
        /// </summary>
        [DefaultValue(true)]
        public bool ShowZero
        {
            get { return _showZero; }
            set
            {
                if (_showZero != value)
                {
                    SetShowZero(RowIndex, value);
                    OnCommonChange();
                }
            }
        }

        /// <summary>
        /// Obtient ou définit le nombre maximum de caractère autorisé (-1 = Pas de limite).
        /// </summary>
        [DefaultValue(-1)]
        public int MaxLength
        {
            get { return _maxLength; }
            set
            {
                if (_maxLength != value)
                {
                    SetMaxLength(RowIndex, value);
                    OnCommonChange();
                }
            }
        }

        /// <summary>
        /// Obtient le champ de saisie de décimales dans la cellule actuellement en cours de modification.
        /// </summary>
        private DataGridViewDecimalTextBoxEditingControl EditingDecimalTextBox
        {
            // Null when the grid is editing with another control type; callers check
            // OwnsEditingDecimalTextBox first.
            get { return DataGridView.EditingControl as DataGridViewDecimalTextBoxEditingControl; }
        }

        /// <summary>
        /// Obtient le Type d'un contrôle utilisé pour éditer la cellule.
        /// </summary>
        /// <returns>Une instance de <see cref="System.Type"/>.</returns>
        public override Type EditType
        {
            get { return _defaultEditType; }
        }

        /// <summary>
        /// Obtient le type de valeur normal pour stocker les valeurs des cellules de cette cellule.
        /// </summary>
        /// <returns>Une instance de <see cref="System.Type"/>.</returns>
        public override Type ValueType
        {
            get
            {
                // A value type set by binding or by the column wins; Decimal is only the fallback.
                if (base.ValueType != null)
                {
                    return base.ValueType;
                }
                return _defaultValueType;
            }
        }

        #region Common FrameWork

        /// <summary>
        /// Retourne une copie de cette cellule.
        /// </summary>
        /// <returns>Une copie de cette instance.</returns>
        public override object Clone()
        {
            // base.Clone copies only the standard cell state, so each custom setting is copied by
            // hand. The copy is a fresh cell with no grid, so its setters only store the value.
            var cell = base.Clone() as DataGridViewDecimalTextBoxCell;
            if (cell != null)
            {
                cell.MinimumValue = MinimumValue;
                cell.MaximumValue = MaximumValue;
                cell.ShowZero = ShowZero;
                cell.MaximumDecimales = MaximumDecimales;
                cell.MaxLength = MaxLength;
            }
            return cell;
        }

        /// <summary>
        /// Indique la persistance du contrôle d'édition utilisé par le contrôle <see cref="System.Windows.Forms.DataGridView" />.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public override void DetachEditingControl()
        {
            // The grid calls this only while an editing control is attached; any other call is
            // treated as a usage error.
            if (DataGridView == null || DataGridView.EditingControl == null)
            {
                throw new InvalidOperationException(WelveLor_Controls.DataGridViewDecimalTextBoxCell_DetachEditingControl_CellIsDetachedOrItsGridHasNoEditingControl);
            }
            var ctrl = DataGridView.EditingControl as DecimalTextBox;
            if (ctrl != null)
            {
                // The Krypton text box sits at Controls[0] of the DecimalTextBox. Clearing its
                // undo buffer stops a later edit from undoing back to another cell's text.
                var tb = ctrl.Controls[0] as ComponentFactory.Krypton.Toolkit.KryptonTextBox;
                if (tb != null)
                {
                    tb.ClearUndo();
                }
            }
            // Undo is cleared before the base detach, while the control is still attached to the
            // grid.
            base.DetachEditingControl();
        }

        /// <summary>
        /// Applique la mise en forme des coordonnées actuelle sur le contrôle d'affichage utilisé pour éditer une cellule.
        /// </summary>
        /// <param name="editingControlBounds">Une <see cref="System.Drawing.Rectangle" /> représentant les limites supérieures du contrôle d'affichage.</param>
        /// <param name="cellStyle">Le style de cellule <see cref="System.Windows.Forms.DataGridViewCellStyle"/> de la cellule en cours de modification.</param>
        /// <returns>Le rectangle <see cref="System.Drawing.Rectangle" />, qui représente les limites supérieures du contrôle d'affichage en cours de modification adaptées à cette cellule.</returns>
        protected static Rectangle GetAdjustedEditingControlBounds(Rectangle editingControlBounds, DataGridViewCellStyle cellStyle)
        {
            if (cellStyle == null)
            {
                throw new ArgumentNullException("cellStyle");
            }
            // Insets the control one pixel on each side so the cell border stays visible. Width is
            // clamped at 0 for very narrow cells.
            editingControlBounds.X = editingControlBounds.X + 1;
            editingControlBounds.Width = Math.Max(0, editingControlBounds.Width - 2);
            // The editor is treated as one line tall: the font height plus 3 pixels.
            int yDecal = cellStyle.Font.Height + 3;
            // The editor is only moved when the cell is taller than that height. Top alignments
            // keep the original Y. Example: height 30, yDecal 16, MiddleLeft gives Y + 7.
            if (yDecal < editingControlBounds.Height)
            {
                switch (cellStyle.Alignment)
                {
                    case DataGridViewContentAlignment.BottomLeft:
                    case DataGridViewContentAlignment.BottomCenter:
                    case DataGridViewContentAlignment.BottomRight:
                        editingControlBounds.Y = editingControlBounds.Y + (editingControlBounds.Height - yDecal);
                        break;
                    case DataGridViewContentAlignment.MiddleLeft:
                    case DataGridViewContentAlignment.MiddleCenter:
                    case DataGridViewContentAlignment.MiddleRight:
                        editingControlBounds.Y = editingControlBounds.Y + ((editingControlBounds.Height - yDecal) / 2);
                        break;
                }
            }
            return editingControlBounds;
        }

        /// <summary>
        /// Retourne les limites de la cellule.
        /// </summary>
        /// <param name="graphics">Une instance de <see cref="System.Drawing.Graphics" />.</param>
        /// <param name="cellStyle">Une <see cref="System.Windows.Forms.DataGridViewCellStyle" />.</param>
        /// <param name="rowIndex">Index de la ligne.</param>
        /// <returns>Un <see cref="System.Drawing.Rectangle" />.</returns>
        protected override Rectangle GetErrorIconBounds(Graphics graphics, DataGridViewCellStyle cellStyle, int rowIndex)
        {
            var ret = base.GetErrorIconBounds(graphics, cellStyle, rowIndex);
            // Shifts the error icon 16 pixels toward the cell's inner side, leaving room next to
            // it. In right-to-left mode the shift goes the other way.
            if (DataGridView.RightToLeft == RightToLeft.Yes)
            {
                ret.X = ret.Left + 16;
            }
            else
            {
                ret.X = ret.Left - 16;
            }
            return ret;
        }

        /// <summary>
        /// Retourne la valeur formatée.
        /// </summary>
        /// <param name="value">Object.</param>
        /// <param name="rowIndex">Index de la ligne.</param>
        /// <param name="cellStyle">Une <see cref="System.Windows.Forms.DataGridViewCellStyle" />.</param>
        /// <param name="valueTypeConverter">Un <see cref="System.ComponentModel.TypeConverter"/>.</param>
        /// <param name="formattedValueTypeConverter">Un <see cref="System.ComponentModel.TypeConverter"/>.</param>
        /// <param name="context">Une valeur <see cref="System.Windows.Forms.DataGridViewDataErrorContexts"/>.</param>
        /// <returns>La valeurs sous forme de <see cref="System.Object"/>.</returns>
        protected override object GetFormattedValue(object value, int rowIndex, ref DataGridViewCellStyle cellStyle, TypeConverter valueTypeConverter, TypeConverter formattedValueTypeConverter, DataGridViewDataErrorContexts context)
        {
            var ret = base.GetFormattedValue(value, rowIndex, ref cellStyle, valueTypeConverter, formattedValueTypeConverter, context);

            decimal num;
            // The formatted text is parsed again with the current culture; text that does not
            // parse is returned unchanged.
            if (ret != null && decimal.TryParse(ret.ToString(), out num))
            {
                // A zero shows as an empty cell when ShowZero is false; the stored value stays 0.
                if (num == 0m && !ShowZero)
                {
                    ret = string.Empty;
                }
            }

            return ret;
        }

        /// <summary>
        /// Retourne la taille preferer d'une cellule.
        /// </summary>
        /// <param name="graphics">Une instance de <see cref="System.Drawing.Graphics" />.</param>
        /// <param name="cellStyle">Une <see cref="System.Windows.Forms.DataGridViewCellStyle" />.</param>
        /// <param name="rowIndex">Index de la ligne.</param>
        /// <param name="constraintSize">Une instance de <see cref="System.Drawing.Size"/>.</param>
        /// <returns>Un <see cref="System.Drawing.Size" />.</returns>
        protected override Size GetPreferredSize(Graphics graphics, DataGridViewCellStyle cellStyle, int rowIndex, Size constraintSize)
        {
            // (-1, -1) is what the grid expects for a cell that is not attached to a grid.
            if (DataGridView == null)
            {
                return new Size(-1, -1);
            }

            var baseSize = base.GetPreferredSize(graphics, cellStyle, rowIndex, constraintSize);

            // A width of 0 means no width constraint, i.e. auto-sizing. The extra 24 pixels leave
            // room for the editing control's additions around the text.
            if (constraintSize.Width == 0)
            {
                baseSize.Width += 24;
            }

            return baseSize;
        }

        /// <summary>
        /// Initialise le contrôle d'affichage utilisé pour éditer la cellule.
        /// </summary>
        /// <param name="rowIndex">Index de la ligne.</param>
        /// <param name="initialFormattedValue">Une <see cref="System.Object"/> qui contient la valeur formatée de la cellule à modifier.</param>
        /// <param name="dataGridViewCellStyle">Une <see cref="System.Windows.Forms.DataGridViewCellStyle"/> qui contient le style de cellule de la cellule en cours d'édition.</param>
        public override void InitializeEditingControl(int rowIndex, object initialFormattedValue, DataGridViewCellStyle dataGridViewCellStyle)
        {
            base.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle);

            // The base call has already set the editor's text from the formatted value. The limits
            // are set before Value so that Value is checked against this cell's limits and not the
            // previous cell's.
            var ctrl = DataGridView.EditingControl as DecimalTextBox;
            if (ctrl != null)
            {
                // No border, so the editor blends into the cell's own border.
                ctrl.BorderStyle = BorderStyle.None;

                ctrl.MinimumValue = MinimumValue;
                ctrl.MaximumValue = MaximumValue;
                ctrl.ShowZero = ShowZero;
                ctrl.MaximumDecimales = MaximumDecimales;
                ctrl.MaxLength = MaxLength;

                decimal value;
                // An empty or unparsable formatted value (for example a zero hidden by ShowZero)
                // starts the editor at 0. NumberStyles.Any accepts group separators and currency
                // symbols.
                if (initialFormattedValue == null || !decimal.TryParse(initialFormattedValue.ToString(), NumberStyles.Any, CultureInfo.CurrentCulture, out value))
                {
                    ctrl.Value = 0;
                }
                else
                {
                    ctrl.Value = value;
                }
            }
        }

        /// <summary>
        /// Détermine si l'appui sur la touche de clavier spécifiée doit entrer la cellule en mode de modification.
        /// </summary>
        /// <param name="e">Une <see cref="System.Windows.Forms.KeyEventArgs" />.</param>
        /// <returns>Une valeur System.Boolean qui détermine si l'appui sur la touche spécifiée doit entrer la cellule en mode de modification.</returns>
        public override bool KeyEntersEditMode(KeyEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException("e");
            }
            // The culture's minus sign is mapped to a virtual key only when it is a single
            // character: '-' is the OemMinus key, compared directly to the KeyCode values.
            var ci = CultureInfo.CurrentCulture;
            var nfi = ci.NumberFormat;
            var negativeChar = 0;
            if (!string.IsNullOrEmpty(nfi.NegativeSign) && nfi.NegativeSign.Length == 1)
            {
                negativeChar = nfi.NegativeSign[0] == '-' ? (int)Keys.OemMinus : 0;
            }

            var validKey = false;
            // The KeyCode number is read as a character. Top-row digit keys have the same codes as
            // '0'-'9'; the numeric keypad is checked separately.
            var val = System.Char.ConvertFromUtf32((int)e.KeyCode);
            if (System.Char.IsDigit(val.ToCharArray()[0]))
            {
                validKey = true;
            }
            else if (e.KeyCode >= Keys.NumPad0 && e.KeyCode <= Keys.NumPad9)
            {
                validKey = true;
            }
            else if (negativeChar == (int)e.KeyCode || Keys.Subtract == e.KeyCode)
            {
                validKey = true;
            }

            // Shift, Alt and Ctrl combinations never start editing, so shortcuts and symbols like
            // Shift+digit keep their usual behavior.
            if (validKey && !e.Shift && !e.Alt && !e.Control)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Retourne une réprésentation de cellule sous forme de chaine de caractère.
        /// </summary>
        /// <returns>Une chaîne qui représente la cellule actuelle.</returns>
        public override string ToString()
        {
            return "DataGridViewDecimalTextBoxCell { ColumnIndex=" + ColumnIndex + ", RowIndex=" + RowIndex + " }";
        }
        #endregion

        #region Internal.
        /// <summary>
        /// Internal so the column can update each row's cell without going through the property,
        /// which would refresh the cell once per row.
        /// </summary>
        internal void SetMinimumValue(int rowIndex, decimal value)
        {
            _valeurMin = value;
            // Only the cell on the row being edited forwards the change to the live editor.
            if (OwnsEditingDecimalTextBox(rowIndex))
            {
                EditingDecimalTextBox.MinimumValue = value;
            }
        }

        internal void SetMaximumValue(int rowIndex, decimal value)
        {
            _valeurMax = value;
            if (OwnsEditingDecimalTextBox(rowIndex))
            {
                EditingDecimalTextBox.MaximumValue = value;
            }
        }

        internal void SetShowZero(int rowIndex, bool value)
        {
            _showZero = value;
            if (OwnsEditingDecimalTextBox(rowIndex))
            {
                EditingDecimalTextBox.ShowZero = value;
            }
        }

        internal void SetMaximumDecimales(int rowIndex, int value)
        {
            _nbMaxDecimales = value;
            if (OwnsEditingDecimalTextBox(rowIndex))
            {
                EditingDecimalTextBox.MaximumDecimales = value;
            }
        }

        internal void SetMaxLength(int rowIndex, int value)
        {
            _maxLength = value;
            if (OwnsEditingDecimalTextBox(rowIndex))
            {
                EditingDecimalTextBox.MaxLength = value;
            }
        }

        private void OnCommonChange()
        {
            // Skipped once the grid is disposing, because refreshing a cell there would touch
            // controls that are being torn down.
            if (DataGridView != null && !DataGridView.IsDisposed && !DataGridView.Disposing)
            {
                // A RowIndex of -1 means a shared or template cell, so the whole column is
                // redrawn; otherwise only this cell is refreshed.
                if (RowIndex == -1)
                {
                    DataGridView.InvalidateColumn(ColumnIndex);
                }
                else
                {
                    DataGridView.UpdateCellValue(ColumnIndex, RowIndex);
                }
            }
        }

        private bool OwnsEditingDecimalTextBox(int rowIndex)
        {
            // Shared cells (row -1) never own the editor, even when the grid is editing.
            if (rowIndex == -1 || DataGridView == null)
            {
                return false;
            }
            var dataGridView = DataGridView.EditingControl as DataGridViewDecimalTextBoxEditingControl;
            return dataGridView != null && rowIndex == dataGridView.EditingControlRowIndex;
        }
        #endregion

        #region Events.
        /// <summary>
        /// Validation Error.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">A <see cref="GallaTor.UI.Core.ValidationErrorEventArgs"/> that contains the event data.</param>
        protected void HandleValidationError(object sender, GallaTor.UI.Core.ValidationErrorEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException("e");
            }
            // Shows the validation message as the cell's error icon tooltip.
            ErrorText = e.Message;
        }

        /// <summary>
        /// Validated.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">A <see cref="EventArgs"/> that contains the event data.</param>
        protected void HandleValidated(object sender, EventArgs e)
        {
            // Clears any earlier error once validation passes.
            ErrorText = string.Empty;
        }
        #endregion
    }
}
