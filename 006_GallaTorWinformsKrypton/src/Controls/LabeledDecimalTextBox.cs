/*
 * Wraps a DecimalTextBox and an optional caption label in one user control that exposes the box
 * through its own properties, methods and events. The value, the limits and the formatting
 * settings pass straight through to the text box, and each numeric setter ends with Validate. Text
 * box events are re-raised as this control's own. ValueChanged and Validated also write Value into
 * data bindings, with _isWritingValue set so that a binding's write-back cannot re-enter the Value
 * setter. MajControl and OnResize keep the label on the left, let the box fill the rest, and lock
 * the control's height to the box.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using GallaTor.Winforms.Krypton.Controls.Design;
using System.Drawing;
using GallaTor.UI.Core;

namespace GallaTor.Winforms.Krypton.Controls
{
    [Designer(typeof(LabeledDecimalTextBoxDesigner))]
    [DefaultBindingProperty("Value")]
    [DefaultEvent("ValueChanged")]
    public sealed partial class LabeledDecimalTextBox : KryptonUserControl
    {
        public LabeledDecimalTextBox() : base()
        {
            //Cet appel est requis par le Concepteur Windows Form.
            InitializeComponent();

            // _showLabel is set after InitializeComponent, so the MajControl call switches the
            // text box from the Dock.Right given in InitializeComponent to Fill beside the
            // left-docked label.
            _showLabel = true;
            MajControl();
        }

        #region ValidationError (EventHandler)

        public event System.EventHandler<GallaTor.UI.Core.ValidationErrorEventArgs> ValidationError;

        private void OnValidationError(GallaTor.UI.Core.ValidationErrorEventArgs e)
        {
            if (ValidationError != null)
                ValidationError(this, e);
        }

        #endregion

        #region ValueChanged (EventHandler)

        public event System.EventHandler ValueChanged;

        private void OnValueChanged(System.EventArgs e)
        {
            // Only bindings on Value whose update mode is OnPropertyChanged are written here, so
            // their source sees each change at once. A binding with a null PropertyName compares
            // as an empty name and is skipped. Bindings set to OnValidation wait for
            // TxtGeneric_Validated.
            foreach (System.Windows.Forms.Binding b in this.DataBindings)
            {
                if ((b.PropertyName ?? "") == "Value" & b.DataSourceUpdateMode == System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged)
                {
                    // While WriteValue runs, the flag makes the Value setter return early, so a
                    // source that pushes the value back cannot reset the text box or rerun
                    // Validate during the write.
                    _isWritingValue = true;
                    b.WriteValue();
                    _isWritingValue = false;
                }
            }

            if (ValueChanged != null)
                ValueChanged(this, e);
        }

        #endregion

        /// <summary>
        /// Focus goes to the inner text box, the part that takes input; the label has TabStop
        /// false.
        /// </summary>
        public new void Focus()
        {
            this.txtGeneric.Focus();
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            // Height always snaps back to the text box's height. While the label shows, width is
            // kept at least label plus box: with a 39-wide label and a 108-wide box, a width of
            // 120 becomes 147. Setting Width here raises the resize again, but the second pass
            // finds no shortfall and stops.
            if (base.Height != this.txtGeneric.Height)
            {
                base.Height = this.txtGeneric.Height;
            }
            if (_showLabel)
            {
                if (base.Width < this.lblTitre.Width + this.txtGeneric.Width)
                {
                    base.Width = this.lblTitre.Width + this.txtGeneric.Width;
                }
            }
            else if (Width < this.txtGeneric.Width)
            {
                Width = this.txtGeneric.Width;
            }
            MajControl();
        }

        protected override void OnMove(EventArgs e)
        {
            base.OnMove(e);
            MajControl();
        }

        /// <summary>
        /// Hides the inherited Enabled and only forwards to it, so it still enables or disables the
        /// whole control, label included. The Obsolete attribute makes the compiler point callers
        /// to TextEnabled, which acts on the text box alone.
        /// </summary>
        [Obsolete("Utiliser TextEnabled à la place de Enabled.")]
        public new bool Enabled
        {
            get { return base.Enabled; }
            set { base.Enabled = value; }
        }

        [Browsable(true), Category("Apparence"), DefaultValue(true), Bindable(true)]
        public bool TextEnabled
        {
            get { return this.txtGeneric.TextEnabled; }
            set
            {
                this.txtGeneric.TextEnabled = value;
                MajControl();
            }
        }

        [Browsable(true), Category("Apparence"), DefaultValue(false), Bindable(true)]
        public bool ReadOnly
        {
            get { return this.txtGeneric.ReadOnly; }
            set { this.txtGeneric.ReadOnly = value; }
        }

        private bool _showLabel;
        /// <summary>
        /// True only around the Binding.WriteValue calls in OnValueChanged and
        /// TxtGeneric_Validated; while it is set, the Value setter ignores assignments.
        /// </summary>
        private bool _isWritingValue;

        [Browsable(true), Category("Apparence"), DefaultValue(true), Bindable(true)]
        public bool ShowLabel
        {
            get { return this._showLabel; }
            set
            {
                this._showLabel = value;
                MajControl();
                // OnResize is called by hand because toggling the label changes the minimum width
                // without raising a resize. With the label hidden, the floor drops to the text box
                // width alone.
                OnResize(System.EventArgs.Empty);
            }
        }

        [Browsable(true), Category("Apparence"), DefaultValue("Label"), Bindable(true)]
        public string LabelText
        {
            get { return this.lblTitre.Text; }
            set
            {
                this.lblTitre.Text = value;
                MajControl();
                // A new caption can change the label's width, so the width floor in OnResize is
                // recomputed.
                OnResize(System.EventArgs.Empty);
            }
        }

        [Browsable(true), Category("Apparence"), DefaultValue(HorizontalAlignment.Center), Bindable(true)]
        public HorizontalAlignment TextAlign
        {
            get { return this.txtGeneric.TextAlign; }
            set { this.txtGeneric.TextAlign = value; }
        }

        [Browsable(true), Category("Apparence"), Bindable(true)]
        public Color ContentBackColor
        {
            get { return this.txtGeneric.ContentBackColor; }
            set { this.txtGeneric.ContentBackColor = value; }
        }

        [Browsable(true), Category("Apparence"), Bindable(true)]
        public Color TextColor
        {
            get { return this.txtGeneric.TextColor; }
            set { this.txtGeneric.TextColor = value; }
        }

        [Browsable(true), Category("Apparence"), Bindable(true)]
        public Color ErrorContentBackColor
        {
            get { return this.txtGeneric.ErrorContentBackColor; }
            set { this.txtGeneric.ErrorContentBackColor = value; }
        }

        [Browsable(true), Category("Apparence"), Bindable(true)]
        public Color ErrorTextColor
        {
            get { return this.txtGeneric.ErrorTextColor; }
            set { this.txtGeneric.ErrorTextColor = value; }
        }

        [Browsable(true), Category("Gestion du nombre décimal"), Bindable(true), DefaultValue(0)]
        public decimal Value
        {
            get { return this.txtGeneric.Value; }
            set
            {
                // Returning here while a binding writes keeps the source's echo of the same value
                // from reaching the text box.
                if (_isWritingValue) return;
                this.txtGeneric.Value = value;
                // Like the limit, decimals, ShowZero and MaxLength setters, this one ends with
                // Validate, which runs the text box's Validate before the container's.
                Validate();
            }
        }

        [Browsable(true), Category("Gestion du nombre décimal"), Bindable(true)]
        public decimal MinimumValue
        {
            get { return this.txtGeneric.MinimumValue; }
            set
            {
                this.txtGeneric.MinimumValue = value;
                Validate();
            }
        }

        [Browsable(true), Category("Gestion du nombre décimal"), Bindable(true)]
        public decimal MaximumValue
        {
            get { return this.txtGeneric.MaximumValue; }
            set
            {
                this.txtGeneric.MaximumValue = value;
                Validate();
            }
        }

        [Browsable(true), Category("Gestion du nombre décimal"), DefaultValue(-1), Bindable(true)]
        public int MaximumDecimales
        {
            get { return this.txtGeneric.MaximumDecimales; }
            set
            {
                this.txtGeneric.MaximumDecimales = value;
                Validate();
            }
        }

        [Browsable(true), Category("Gestion du nombre décimal"), DefaultValue(false)]
        public bool ShowZero
        {
            get { return this.txtGeneric.ShowZero; }
            set
            {
                this.txtGeneric.ShowZero = value;
                Validate();
            }
        }

        [Browsable(true), Category("Gestion du nombre décimal"), DefaultValue(-1)]
        public int MaxLength
        {
            get { return this.txtGeneric.MaxLength; }
            set
            {
                this.txtGeneric.MaxLength = value;
                Validate();
            }
        }

        public override void Refresh()
        {
            this.txtGeneric.Refresh();
            base.Refresh();
        }

        public new void Validate()
        {
            this.txtGeneric.Validate();
            base.Validate();
        }

        /// <summary>
        /// Procedure d'update de l'apparence du control en fonction du parametre showLabel.
        /// </summary>
        private void MajControl()
        {
            // Both branches dock the text box Fill; only the label changes. When hidden, the label
            // is undocked and no longer takes a strip on the left, so the box spans the full
            // width.
            if (_showLabel)
            {
                this.lblTitre.Location = new Point(0, 0);
                this.lblTitre.Dock = DockStyle.Left;
                this.lblTitre.Visible = true;
                this.txtGeneric.Dock = DockStyle.Fill;
            }
            else
            {
                this.lblTitre.Dock = DockStyle.None;
                this.lblTitre.Visible = false;
                this.txtGeneric.Dock = DockStyle.Fill;
            }
        }

        public void SelectAll()
        {
            this.txtGeneric.SelectAll();
        }

        public void Select(int startIndex, int length)
        {
            this.txtGeneric.Select(startIndex, length);
        }

        public new void Select()
        {
            this.txtGeneric.Select();
        }

        /// <summary>
        /// These handlers re-raise each text box event through this control's own On method, so
        /// subscribers see key, focus, text and validation events with this control as sender.
        /// </summary>
        private void TxtGeneric_KeyDown(object sender, KeyEventArgs e)
        {
            this.OnKeyDown(e);
        }

        private void TxtGeneric_KeyPress(object sender, KeyPressEventArgs e)
        {
            this.OnKeyPress(e);
        }

        private void TxtGeneric_KeyUp(object sender, KeyEventArgs e)
        {
            this.OnKeyUp(e);
        }

        private void TxtGeneric_Enter(object sender, System.EventArgs e)
        {
            this.OnEnter(e);
        }

        private void TxtGeneric_GotFocus(object sender, System.EventArgs e)
        {
            this.OnGotFocus(e);
        }

        private void TxtGeneric_Leave(object sender, System.EventArgs e)
        {
            this.OnLeave(e);
        }

        private void TxtGeneric_LostFocus(object sender, System.EventArgs e)
        {
            this.OnLostFocus(e);
        }

        private void TxtGeneric_Resize(object sender, System.EventArgs e)
        {
            // A resize of the text box, such as one caused by a font change, reruns OnResize so
            // this control's height follows the box.
            this.OnResize(e);
        }

        private void TxtGeneric_TextChanged(object sender, System.EventArgs e)
        {
            this.OnTextChanged(e);
        }

        private void TxtGeneric_Validated(object sender, System.EventArgs e)
        {
            // Every binding whose mode is OnValidation is written here, whatever property it
            // binds, before Validated is raised. Handlers of Validated therefore see the source
            // already updated.
            foreach (System.Windows.Forms.Binding b in this.DataBindings)
            {
                if (b.DataSourceUpdateMode == System.Windows.Forms.DataSourceUpdateMode.OnValidation)
                {
                    _isWritingValue = true;
                    b.WriteValue();
                    _isWritingValue = false;
                }
            }
            this.OnValidated(e);
        }

        private void TxtGeneric_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // The same CancelEventArgs object goes to this control's handlers, so setting Cancel
            // there also cancels the text box's validation.
            this.OnValidating(e);
        }

        private void TxtGeneric_ValidationError(object sender, GallaTor.UI.Core.ValidationErrorEventArgs e)
        {
            this.OnValidationError(e);
        }

        private void TxtGeneric_ValueChanged(object sender, System.EventArgs e)
        {
            // Goes through OnValueChanged so that OnPropertyChanged bindings are written before
            // ValueChanged subscribers run.
            this.OnValueChanged(e);
        }
    }
}
