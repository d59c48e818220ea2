namespace GallaTor.Winforms.Krypton.Controls
{
    using System;
    using System.Globalization;
    using System.Windows.Forms;

    using ComponentFactory.Krypton.Toolkit;

    /// <summary>
    /// This control is made to be plugged into a DataGridView to allow the editing of decimal valeu. It implements the IDataGridViewEditingControl interface.
    /// </summary>
    public class DataGridViewDecimalTextBoxEditingControl : DecimalTextBox, IDataGridViewEditingControl
    {
        private System.Windows.Forms.DataGridView _dataGridViewControl;
        private bool _valueChanged;
        private int _rowIndex;
        /// <summary>
        /// Created and configured in InitializeComponent. The methods below reach the inner text
        /// box through Controls[0].
        /// </summary>
        private KryptonTextBox innerTextBox;

        /// <summary>
        /// Constructor for the DataGridViewDecimalTextBoxEditingControl class.
        /// </summary>
        public DataGridViewDecimalTextBoxEditingControl()
        {
            InitializeComponent();
            // TabStop is off so that Tab goes to the grid's cell navigation instead of stopping on
            // the editor.
            TabStop = false;
        }

        /// <summary>
        /// Obtient ou définit la <see cref="System.Windows.Forms.DataGridView"/> à laquelle le contrôle d'affichage appartient.
        /// </summary>
        /// <returns>Une instance de <see cref="System.Windows.Forms.DataGridView"/>.</returns>
        public virtual System.Windows.Forms.DataGridView EditingControlDataGridView
        {
            get { return _dataGridViewControl; }
            set { _dataGridViewControl = value; }
        }

        /// <summary>
        /// Obtient ou définit la valeur formatée de la cellule.
        /// </summary>
        /// <returns>Un <see cref="System.Object"/>.</returns>
        public virtual object EditingControlFormattedValue
        {
            get { return GetEditingControlFormattedValue(DataGridViewDataErrorContexts.Formatting); }
            // The grid always supplies formatted values as strings here; any other type throws
            // InvalidCastException.
            set { SetText((string)value); }
        }

        /// <summary>
        /// Obtient ou définit l'index de ligne pour la cellule actuellement en cours de modification.
        /// </summary>
        /// <returns>Une valeur <see cref="System.Int32"/> qui représente l'index de ligne de la cellule en cours d'édition.</returns>
        public virtual int EditingControlRowIndex
        {
            get { return _rowIndex; }
            set { _rowIndex = value; }
        }

        /// <summary>
        /// Obtient ou définit une valeur indiquant si la valeur du contrôle d'affichage a changé.
        /// </summary>
        /// <returns>
        /// Une valeur System.Boolean.
        /// </returns>
        public virtual bool EditingControlValueChanged
        {
            get { return _valueChanged; }
            set { _valueChanged = value; }
        }

        /// <summary>
        /// Obtient le <see cref="System.Windows.Forms.Cursor"/> actuel à utiliser lorsque la souris se trouve sur le panneau contenant le contrôle d'affichage.
        /// </summary>
        /// <returns>Une instance de <see cref="System.Windows.Forms.Cursor"/>.</returns>
        public virtual Cursor EditingPanelCursor
        {
            get { return Cursors.Default; }
        }

        /// <summary>
        /// Obtient une valeur indiquant si le contrôle doit être repositionné dans la cellule chaque fois que la valeur change.
        /// </summary>
        /// <returns>
        /// Une valeur System.Boolean qui indique si le contrôle doit être repositionné.
        /// </returns>
        public virtual bool RepositionEditingControlOnValueChange
        {
            get { return false; }
        }

        /// <summary>
        /// Applique la mise en forme de cellule par défaut pour le type de cellule correspondant sur le contrôle d'affichage qui est utilisé pour éditer une cellule.
        /// </summary>
        /// <param name="dataGridViewCellStyle">Une <see cref="System.Windows.Forms.DataGridViewCellStyle"/> qui représente le style de la <see cref="System.Windows.Forms.DataGridViewCell"/> en cours d'édition.</param>
        public virtual void ApplyCellStyleToEditingControl(DataGridViewCellStyle dataGridViewCellStyle)
        {
            if (dataGridViewCellStyle == null)
            {
                throw new ArgumentNullException("dataGridViewCellStyle");
            }
            Font = dataGridViewCellStyle.Font;
            // The editor needs an opaque color. Alpha is forced to 255 and the grid's editing
            // panel gets the same color, so no seam shows around the editor.
            if (dataGridViewCellStyle.BackColor.A < 255)
            {
                var backColor = System.Drawing.Color.FromArgb(255, dataGridViewCellStyle.BackColor);
                BackColor = backColor;
                _dataGridViewControl.EditingPanel.BackColor = backColor;
            }
            else
            {
                BackColor = dataGridViewCellStyle.BackColor;
            }
            ForeColor = dataGridViewCellStyle.ForeColor;
            // The cell alignment is reduced to horizontal alignment only; vertical placement is
            // handled by the cell's GetAdjustedEditingControlBounds.
            TextAlign = DataGridView.TranslateAlignment(dataGridViewCellStyle.Alignment);
        }

        /// <summary>
        /// Détermine si la touche de clavier spécifiée s'est produite et doit être traitée par le contrôle d'affichage.
        /// </summary>
        /// <param name="keyData">Une valeur de la énumération qui représente la touche exécutée.</param>
        /// <param name="dataGridViewWantsInputKey">La valeur true lorsque le <see cref="System.Windows.Forms.DataGridView"/> souhaite traiter la touche spécifiée ; sinon, false.</param>
        /// <returns>
        /// Une valeur System.Boolean qui indique si la valeur clé spécifiée doit être gérée par le contrôle d'affichage.
        /// </returns>
        public virtual bool EditingControlWantsInputKey(Keys keyData, bool dataGridViewWantsInputKey)
        {
            // Arrow keys stay inside the editor while the caret can still move in that direction.
            // At the text's edge the key is returned to the grid, so the user moves to the next
            // cell. In right-to-left layout the edges are swapped.
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Right:
                    var tb = Controls[0] as KryptonTextBox;
                    if (tb != null)
                    {
                        if ((RightToLeft == RightToLeft.No && (tb.SelectionLength != 0 || tb.SelectionStart != tb.Text.Length)) ||
                            (RightToLeft == RightToLeft.Yes && (tb.SelectionLength != 0 || tb.SelectionStart != 0)))
                        {
                            return true;
                        }
                    }
                    break;
                case Keys.Left:
                    var tb1 = Controls[0] as KryptonTextBox;
                    if (tb1 != null)
                    {
                        if ((RightToLeft == RightToLeft.No && (tb1.SelectionLength != 0 || tb1.SelectionStart != 0)) ||
                            (RightToLeft == RightToLeft.Yes && (tb1.SelectionLength != 0 || tb1.SelectionStart != tb1.Text.Length)))
                        {
                            return true;
                        }
                    }
                    break;
                case Keys.Down:
                    // Down and Up are kept by the editor while Value can still step toward
                    // MinimumValue or MaximumValue; at the limit the key moves the current row
                    // instead.
                    if (Value > MinimumValue)
                    {
                        return true;
                    }
                    break;
                case Keys.Up:
                    if (Value < MaximumValue)
                    {
                        return true;
                    }
                    break;
                case Keys.Home:
                case Keys.End:
                    // If the end key is pressed then cursor will move to end and home key press will move cursor to beginning.
                    var tb2 = Controls[0] as KryptonTextBox;
                    if (tb2 != null)
                    {
                        // Home and End are kept by the editor unless all the text is selected;
                        // then the grid uses them to move to the first or last cell.
                        if (tb2.SelectionLength != tb2.Text.Length)
                        {
                            return true;
                        }
                    }
                    break;
                case Keys.Delete:
                    var tb3 = Controls[0] as KryptonTextBox;
                    if (tb3 != null)
                    {
                        // Delete is kept by the editor while there is a selection or a character
                        // after the caret; otherwise the grid handles it.
                        if (tb3.SelectionLength > 0 || tb3.SelectionStart < tb3.Text.Length)
                        {
                            return true;
                        }
                    }
                    break;
            }

            // For any other key, the editor takes it only when the grid does not want it.
            return !dataGridViewWantsInputKey;
        }

        /// <summary>
        /// Retourne la valeur formatée de la cellule en cours d'édition par le contrôle d'affichage.
        /// </summary>
        /// <param name="context">Une des valeurs de <see cref="System.Windows.Forms.DataGridViewDataErrorContexts"/>.</param>
        /// <returns>
        /// Un <see cref="System.Object"/> que représente la valeur formatée du contrôle d'affichage.
        /// </returns>
        public object GetEditingControlFormattedValue(DataGridViewDataErrorContexts context)
        {
            // The value is formatted with the current culture so the cell's parser (TryParse with
            // the current culture) reads it back the same way. The context argument is ignored.
            return Value.ToString(CultureInfo.CurrentCulture);
        }

        /// <summary>
        /// Prépare le contrôle d'affichage spécifié pour l'édition selon les paramètres de clé spécifiés.
        /// </summary>
        /// <param name="selectAll">En lecture seule.</param>
        public void PrepareEditingControlForEdit(bool selectAll)
        {
            var tb = Controls[0] as KryptonTextBox;
            if (tb != null)
            {
                if (selectAll)
                {
                    tb.SelectAll();
                }
                else
                {
                    // When nothing is selected, the caret goes to the end of the text, so a typed
                    // key is added after the existing digits.
                    tb.SelectionStart = tb.Text.Length;
                }
            }
        }

        /// <summary>
        /// Permet au contrôle d'affichage de gérer l'appui sur une touche dans une <see cref="System.Windows.Forms.DataGridViewCell"/> liée.
        /// </summary>
        /// <param name="e">Une <see cref="System.Windows.Forms.KeyPressEventArgs"/> qui contient l'événement.</param>
        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException("e");
            }
            // The base control handles the key first. Only digits, the decimal separator, the
            // group separator and the minus sign (each a single character in the culture) mark the
            // cell dirty. Other keys, such as Backspace, rely on OnValueChanged.
            base.OnKeyPress(e);

            // A partir de la, valider la touche appuyé.
            var notifyDataGridView = false;
            if (System.Char.IsDigit(e.KeyChar))
            {
                notifyDataGridView = true;
            }
            else
            {
                var ci = CultureInfo.CurrentCulture;
                var nfi = ci.NumberFormat;
                if (!string.IsNullOrEmpty(nfi.NumberDecimalSeparator) && nfi.NumberDecimalSeparator.Length == 1)
                {
                    notifyDataGridView = nfi.NumberDecimalSeparator[0] == e.KeyChar;
                }
                if (!notifyDataGridView && !string.IsNullOrEmpty(nfi.NumberGroupSeparator) && nfi.NumberGroupSeparator.Length == 1)
                {
                    notifyDataGridView = nfi.NumberGroupSeparator[0] == e.KeyChar;
                }
                if (!notifyDataGridView && !string.IsNullOrEmpty(nfi.NegativeSign) && nfi.NegativeSign.Length == 1)
                {
                    notifyDataGridView = nfi.NegativeSign[0] == e.KeyChar;
                }
            }

            if (notifyDataGridView)
            {
                NotifyDataGridViewOfValueChange();
            }
        }

        /// <summary>
        /// Survient quand la propriété Value a changé.
        /// </summary>
        /// <param name="e">A <see cref="System.EventArgs"/> that contains the event data.</param>
        protected override void OnValueChanged(EventArgs e)
        {
            base.OnValueChanged(e);

            // Only changes made while the editor has focus count as user edits. Setting Value in
            // InitializeEditingControl does not mark the cell dirty.
            if (ContainsFocus)
            {
                NotifyDataGridViewOfValueChange();
            }
        }

        /// <summary>
        /// Permet au contrôle d'affichage de gérer un message d'appui sur une touche dans une <see cref="System.Windows.Forms.DataGridViewCell"/> liée.
        /// </summary>
        /// <param name="m">Message qui doit être traité.</param>
        /// <returns>
        /// La valeur true si le caractère du sélecteur a été traité. Sinon, false.
        /// </returns>
        protected override bool ProcessKeyEventArgs(ref Message m)
        {
            // Keys the grid forwards are sent straight to the inner Krypton text box, so the first
            // keystroke that starts editing is not lost.
            var tb = Controls[0] as KryptonTextBox;
            if (tb != null)
            {
                // Let the Text box handle the key strokes.
                SafeNativeMethods.SendMessage(tb.Handle, m.Msg, m.WParam, m.LParam);
                return true;
            }
            return base.ProcessKeyEventArgs(ref m);
        }

        /// <summary>
        /// Notifies the DataGridView that the contents of the cell have changed.
        /// </summary>
        private void NotifyDataGridViewOfValueChange()
        {
            // The grid is told only once per edit. The grid clears EditingControlValueChanged
            // after committing, which lets the next edit notify again.
            if (!_valueChanged)
            {
                _valueChanged = true;
                // This assumes EditingControlDataGridView is set; the grid sets it before any key
                // or value event reaches the editor.
                _dataGridViewControl.NotifyCurrentCellDirty(true);
            }
        }

        private void InitializeComponent()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(DataGridViewDecimalTextBoxEditingControl));
            innerTextBox = new KryptonTextBox();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            SuspendLayout();
            // 
            // innerTextBox
            // 
            resources.ApplyResources(innerTextBox, "InnerTextBox");
            innerTextBox.Name = "InnerTextBox";
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            BackStyleType = BackStyleType.Form;
            Name = "DataGridViewDecimalTextBoxEditingControl";
            TextAlign = HorizontalAlignment.Center;
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            ResumeLayout(false);
            PerformLayout();

        }
    }
}
