/*
 * A Krypton user control that pairs a caption label with a DateSelector date picker, keeps its own
 * size fitted to them, and re-raises the picker's events as its own. Most properties pass straight
 * through to the inner picker. Setters that can change the layout call MajControl, which docks the
 * label on the left or hides it, and ShowLabel and LabelText then rerun OnResize. Value treats an
 * unchecked picker as default(DateTime) and the reverse. The key handlers turn Tab and Enter into
 * a simulated Tab press so that focus moves on.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using System.Diagnostics;
using System.Globalization;
using ComponentFactory.Krypton.Toolkit;
using GallaTor.Winforms.Krypton.Controls.Design;

namespace GallaTor.Winforms.Krypton.Controls {
    /// <summary>
    /// DefaultEvent makes ValueChanged the event the designer wires when the control is
    /// double-clicked.
    /// </summary>
    [Designer(typeof(LabeledDateSelectorDesigner)), DefaultEvent("ValueChanged")]
    public sealed class LabeledDateSelector : KryptonUserControl {

        #region Events

        /// <summary>
        /// This hides any inherited ValueChanged, and it is raised only from
        /// DtPickGeneric_ValueChanged, so subscribers see only the inner picker's changes.
        /// </summary>
        public new event EventHandler ValueChanged;
        private void OnValueChanged(EventArgs e) {
            if (ValueChanged != null) { ValueChanged(this, e); }
        }

        public new event EventHandler ValueNullableChanged;
        private void OnValueNullableChanged(EventArgs e) {
            if (ValueNullableChanged != null) { ValueNullableChanged(this, e); }
        }

        /// <summary>
        /// Focus is sent to the inner picker, so keyboard input goes to the date field and not to
        /// the container.
        /// </summary>
        public new void Focus() {
            this.dtPickGeneric.Focus();
        }

        #endregion

        #region Initialisation et dimensionnement du user control

        /// <summary>
        /// The height is held to the picker's height, and the width cannot drop below the picker's
        /// width, plus the label's width when the label is shown. For example, a 39-wide label and
        /// an 86-wide picker give a floor of 125, which matches the designer size. Assigning Height
        /// or Width raises this method again, but the second pass finds nothing to change.
        /// </summary>
        protected override void OnResize(EventArgs e) {
            base.OnResize(e);
            if (this.Height != this.dtPickGeneric.Height) { this.Height = this.dtPickGeneric.Height; }
            if (_showLabel) {
                if (this.Width < (this.lblTitre.Width + this.dtPickGeneric.Width)) { this.Width = (this.lblTitre.Width + this.dtPickGeneric.Width); }
            } else {
                if (this.Width < this.dtPickGeneric.Width) { this.Width = this.dtPickGeneric.Width; }
            }
        }

        #endregion

        #region Propriétés

        /// <summary>
        /// This toggles the whole user control through base.Enabled, while DateEnabled affects only
        /// the picker.
        /// </summary>
        [Obsolete("Utiliser DateEnabled à la place de Enabled.")]
        public new bool Enabled {
            get { return base.Enabled; }
            set { base.Enabled = value; }
        }

        /// <summary>
        /// Set to true in the constructor after InitializeComponent. OnResize and MajControl both
        /// read it.
        /// </summary>
        private bool _showLabel;
        [Browsable(true)]
        [Category("Apparence")]
        [DefaultValue(true)]
        [Bindable(false)]
        public bool ShowLabel {
            get { return _showLabel; }
            set {
                // The field has to be updated before MajControl and OnResize run, because both of
                // them read it.
                _showLabel = value;
                MajControl();
                this.OnResize(EventArgs.Empty);
            }
        }

        [Browsable(true)]
        [Category("Apparence")]
        [DefaultValue("Label")]
        [Bindable(false)]
        public string LabelText {
            get { return lblTitre.Text; }
            set {
                lblTitre.Text = value;
                MajControl();
                // OnResize is rerun so the minimum width is worked out again from the label's
                // current width.
                this.OnResize(EventArgs.Empty);
            }
        }

        [Browsable(true)]
        [Category("Apparence de la date")]
        [DefaultValue(DateTimePickerFormat.Short)]
        [Bindable(false)]
        public DateTimePickerFormat Format {
            get { return dtPickGeneric.Format; }
            set {
                dtPickGeneric.Format = value;
                MajControl();
            }
        }

        [Browsable(true)]
        [Category("Apparence de la date")]
        [DefaultValue("")]
        [Bindable(false)]
        public string CustomFormat {
            get { return dtPickGeneric.CustomFormat; }
            set {
                dtPickGeneric.CustomFormat = value;
                MajControl();
            }
        }

        [Browsable(true)]
        [Category("Apparence de la date")]
        [DefaultValue(" ")]
        [Bindable(false)]
        public string CustomNullText {
            get { return dtPickGeneric.CustomNullText; }
            set {
                dtPickGeneric.CustomNullText = value;
                MajControl();
            }
        }

        [Browsable(true)]
        [Category("Apparence de la date")]
        [DefaultValue(true)]
        [Bindable(false)]
        public bool DateEnabled {
            get { return dtPickGeneric.Enabled; }
            set {
                dtPickGeneric.Enabled = value;
                MajControl();
            }
        }

        [Browsable(true)]
        [Category("Apparence de la date")]
        [DefaultValue(false)]
        [Bindable(false)]
        public new bool ReadOnly {
            get { return dtPickGeneric.ReadOnly; }
            // Only forwarded. MajControl is not called because the layout does not depend on it.
            set { dtPickGeneric.ReadOnly = value; }
        }

        [Browsable(true)]
        [Category("Apparence de la date")]
        [DefaultValue(false)]
        [Bindable(false)]
        public bool ShowUpDown {
            get { return dtPickGeneric.ShowUpDown; }
            set {
                dtPickGeneric.ShowUpDown = value;
                MajControl();
            }
        }

        [Browsable(true)]
        [Category("Apparence de la date")]
        [DefaultValue(false)]
        [Bindable(false)]
        public bool ShowCheckBox {
            get { return dtPickGeneric.ShowCheckBox; }
            set {
                dtPickGeneric.ShowCheckBox = value;
                MajControl();
            }
        }

        [Browsable(true)]
        [Category("Gestion de la date")]
        [DefaultValue(true)]
        [Bindable(false)]
        public bool ClearOnDeletePressed {
            get { return dtPickGeneric.ClearOnDeletePressed; }
            set { dtPickGeneric.ClearOnDeletePressed = value; }
        }

        [Browsable(true)]
        [Category("Gestion de la date")]
        [DefaultValue(false)]
        [Bindable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool Checked {
            // Hidden from designer serialization. The constructor sets it from DesignMode.
            get { return dtPickGeneric.Checked; }
            set { dtPickGeneric.Checked = value; }
        }

        [Browsable(true)]
        [Category("Gestion de la date")]
        [DefaultValue(typeof(DateTime), null)]
        [Bindable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public DateTime Value {
            get {
                // An unchecked picker stands for "no date" and returns default(DateTime). A
                // checked picker returns only the date part, so 14:30 on a given day comes back as
                // that day at midnight.
                if (dtPickGeneric.Checked) {
                    return dtPickGeneric.Value.Date;
                } else {
                    return default(DateTime);
                }
            }
            set {
                // default(DateTime) clears the date. The picker's retained value is first clamped
                // into MinDate..MaxDate, so the control keeps a valid value while it shows as
                // empty. Any other date is assigned and the picker is checked.
                if (value == default(DateTime)) {
                    //En date à null, on ramène les valeur MIN et MAX dans les "limites" de la date du controle pour ne pas le mettre dans une impasse
                    //Mais on laisse la date dans un état "vierge"
                    if (dtPickGeneric.Value < dtPickGeneric.MinDate) { dtPickGeneric.Value = MinDate; }
                    if (dtPickGeneric.Value > dtPickGeneric.MaxDate) { dtPickGeneric.Value = MaxDate; }
                    dtPickGeneric.Checked = false;
                } else {
                    dtPickGeneric.Value = value;
                    dtPickGeneric.Checked = true;
                }
                MajControl();
            }
        }

        [Browsable(true)]
        [Category("Gestion de la date")]
        [DefaultValue(typeof(DateTime), null)]
        [Bindable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public object ValueNullable {
            // The null handling comes entirely from DateSelector.ValueNullable. Changes here raise
            // ValueNullableChanged through the forwarding handler.
            get { return dtPickGeneric.ValueNullable; }
            set {
                dtPickGeneric.ValueNullable = value;
                MajControl();
            }
        }

        [Browsable(true)]
        [Category("Gestion de la date")]
        [DefaultValue(typeof(DateTime), "01/01/1900")]
        [Bindable(false)]
        public DateTime MinDate {
            get { return dtPickGeneric.MinDate; }
            set {
                // Goes through the picker's own MinDate. Value clamps against these limits when it
                // is cleared.
                dtPickGeneric.MinDate = value;
                MajControl();
            }
        }

        [Browsable(true)]
        [Category("Gestion de la date")]
        [DefaultValue(typeof(DateTime), "31/12/9998")]
        [Bindable(false)]
        public DateTime MaxDate {
            get { return dtPickGeneric.MaxDate; }
            set {
                dtPickGeneric.MaxDate = value;
                MajControl();
            }
        }

        /// <summary>
        /// The picker fills in both branches, and only the label changes. A hidden label is also
        /// undocked, so it takes no space and the picker spans the full width.
        /// </summary>
        private void MajControl() {
            if (_showLabel) {
                lblTitre.Dock = DockStyle.Left;
                lblTitre.Visible = true;
                dtPickGeneric.Dock = DockStyle.Fill;
            } else {
                lblTitre.Dock = DockStyle.None;
                lblTitre.Visible = false;
                dtPickGeneric.Dock = DockStyle.Fill;
            }
        }

        /// <summary>
        /// Sets the range to 1900-01-01 through 2099-12-31. It goes through the properties, so
        /// MajControl runs for each one.
        /// </summary>
        public void ResetMinMax() {
            this.MinDate = new DateTime(1900, 1, 1);
            this.MaxDate = new DateTime(2099, 12, 31);
        }

        #endregion

        #region Constructeurs

        public LabeledDateSelector() {
            // Cet appel est requis par le Concepteur Windows Form.
            InitializeComponent();

            // Ajoutez une initialisation quelconque après l'appel InitializeComponent()
            _showLabel = true;
            // This sets a date and checks the picker. The next line then sets Checked from
            // DesignMode, so when DesignMode is false the control starts unchecked and Value reads
            // as default(DateTime).
            this.Value = System.DateTime.Now;
            this.Checked = this.DesignMode;
            // Applies the shared KryptonUserControl content padding to the picker.
            dtPickGeneric.StateCommon.Content.Padding = KryptonUserControl.ContentPadding;
            // Replaces the zero-tick CalendarTodayDate set in InitializeComponent with the current
            // date.
            dtPickGeneric.CalendarTodayDate = DateTime.Now;
            this.Enabled = true;

            // Fits the height to the picker before the first layout pass, then applies the label
            // docking.
            this.Height = this.dtPickGeneric.Height;
            MajControl();
        }

        #endregion

        #region Transfert des évènements du DateSelector vers le LabeledDateSelector

        private void DtPickGeneric_KeyDown(object sender, KeyEventArgs e) {
            System.Windows.Forms.Keys k = e.KeyCode;
            // Tab or Return is swallowed, and a Tab is sent with SendKeys instead, so both keys
            // move focus to the next control. Every key, including these two, is still re-raised
            // as this control's KeyDown with fresh arguments.
            if (k == System.Windows.Forms.Keys.Tab | k == System.Windows.Forms.Keys.Return) {
                e.Handled = true;
                e.SuppressKeyPress = true;
                SendKeys.SendWait("{TAB}");
            } else {
                e.Handled = false;
            }
            this.OnKeyDown(new KeyEventArgs(e.KeyData));
        }

        private void DtPickGeneric_KeyPress(object sender, KeyPressEventArgs e) {
            int k = System.Char.ConvertToUtf32(e.KeyChar.ToString(System.Globalization.CultureInfo.CurrentCulture), 0);
            // Codes 13 and 9 are the characters of Return and Tab. They are marked handled because
            // KeyDown has already turned those keys into a Tab. The fresh arguments forwarded
            // below mean an outer handler cannot affect e.
            if (k == 13 | k == 9) {
                //Event orphelin car le OnKeyDown envoi un {TAB}.
                e.Handled = true;
            }
            this.OnKeyPress(new KeyPressEventArgs(e.KeyChar));
        }

        /// <summary>
        /// From here down, each picker event is re-raised as the matching event of this control, so
        /// code using the control sees one input element.
        /// </summary>
        private void DtPickGeneric_KeyUp(object sender, KeyEventArgs e) {
            this.OnKeyUp(new KeyEventArgs(e.KeyData));
        }

        private void DtPickGeneric_Enter(object sender, EventArgs e) {
            this.OnEnter(e);
        }

        private void DtPickGeneric_GotFocus(object sender, EventArgs e) {
            this.OnGotFocus(e);
        }

        private void DtPickGeneric_Leave(object sender, EventArgs e) {
            this.OnLeave(e);
        }

        private void DtPickGeneric_LostFocus(object sender, EventArgs e) {
            this.OnLostFocus(e);
        }

        private void DtPickGeneric_TextChanged(object sender, EventArgs e) {
            this.OnTextChanged(e);
        }

        private void DtPickGeneric_Validated(object sender, EventArgs e) {
            this.OnValidated(e);
        }

        private void DtPickGeneric_Validating(object sender, System.ComponentModel.CancelEventArgs e) {
            this.OnValidating(e);
        }

        private void DtPickGeneric_Resize(object sender, EventArgs e) {
            // A size change in the picker, for example after a font change, reruns this control's
            // OnResize so its height follows.
            this.OnResize(e);
        }

        private void DtPickGeneric_ValueChanged(object sender, EventArgs e) {
            this.OnValueChanged(e);
        }

        private void DtPickGeneric_ValueNullableChanged(object sender, EventArgs e) {
            this.OnValueNullableChanged(e);
        }

        #endregion

        #region Code généré par le Concepteur Windows Form

        /// <summary>
        /// Nettoyage des ressources utilisées.
        /// </summary>
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing) {
            // InitializeComponent never assigns components, so the null test keeps Dispose from
            // calling into a missing container.
            if (disposing & components != null) { components.Dispose(); }
            base.Dispose(disposing);
        }

        //REMARQUE : la procédure suivante est requise par le Concepteur Windows Form.
        //Elle peut être modifiée en utilisant le Concepteur Windows Form.
        //Ne la modifiez pas en utilisant l'éditeur de code.
        [DebuggerStepThrough()]
        private void InitializeComponent() {
            this.lblTitre = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.dtPickGeneric = new GallaTor.Winforms.Krypton.Controls.DateSelector();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            //
            //lblTitre
            //
            this.lblTitre.Dock = DockStyle.Left;
            this.lblTitre.Location = new Point(0, 0);
            this.lblTitre.Name = "lblTitre";
            this.lblTitre.Size = new Size(39, 20);
            this.lblTitre.TabIndex = 2;
            this.lblTitre.TabStop = false;
        //
        //dtPickGeneric
        //
        this.dtPickGeneric.AlwaysActive = false;
        this.dtPickGeneric.AutoShift = true;
            this.dtPickGeneric.CalendarTodayDate = new System.DateTime(((long)(0)));
            this.dtPickGeneric.CalendarTodayText = "Aujourd\'hui :";
            this.dtPickGeneric.CustomNullText = " ";
            this.dtPickGeneric.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dtPickGeneric.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtPickGeneric.Location = new System.Drawing.Point(39, 0);
            this.dtPickGeneric.MinimumSize = new System.Drawing.Size(40, 0);
            this.dtPickGeneric.Name = "dtPickGeneric";
            this.dtPickGeneric.Size = new System.Drawing.Size(86, 21);
            this.dtPickGeneric.TabIndex = 3;
            this.dtPickGeneric.ValueChanged += new System.EventHandler(this.DtPickGeneric_ValueChanged);
            this.dtPickGeneric.ValueNullableChanged += new System.EventHandler(this.DtPickGeneric_ValueNullableChanged);
            this.dtPickGeneric.TextChanged += new System.EventHandler(this.DtPickGeneric_TextChanged);
            this.dtPickGeneric.Enter += new System.EventHandler(this.DtPickGeneric_Enter);
            this.dtPickGeneric.GotFocus += new System.EventHandler(this.DtPickGeneric_GotFocus);
            this.dtPickGeneric.KeyDown += new System.Windows.Forms.KeyEventHandler(this.DtPickGeneric_KeyDown);
            this.dtPickGeneric.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.DtPickGeneric_KeyPress);
            this.dtPickGeneric.KeyUp += new System.Windows.Forms.KeyEventHandler(this.DtPickGeneric_KeyUp);
            this.dtPickGeneric.Leave += new System.EventHandler(this.DtPickGeneric_Leave);
            this.dtPickGeneric.LostFocus += new System.EventHandler(this.DtPickGeneric_LostFocus);
            this.dtPickGeneric.Resize += new System.EventHandler(this.DtPickGeneric_Resize);
            this.dtPickGeneric.Validating += new System.ComponentModel.CancelEventHandler(this.DtPickGeneric_Validating);
            this.dtPickGeneric.Validated += new System.EventHandler(this.DtPickGeneric_Validated);
            //
            //LabeledDateSelector
            //
            this.AutoScaleMode = AutoScaleMode.Inherit;
            this.Controls.Add(this.dtPickGeneric);
            this.Controls.Add(this.lblTitre);
            this.Font = new System.Drawing.Font("Arial", 8.25F);
            this.Name = "LabeledDateSelector";
            this.Size = new System.Drawing.Size(125, 20);
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        //Notez que la déclaration ci-dessous est requise par le Concepteur Windows Form.
        private IContainer components;
        /// <summary>
        /// The picker that holds all of the date state. Every date property reads from it and
        /// writes to it.
        /// </summary>
        private DateSelector dtPickGeneric;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lblTitre;

        #endregion
    }
}
