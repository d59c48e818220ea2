using GallaTor.UI.Core;
using ComponentFactory.Krypton.Toolkit;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace GallaTor.Winforms.Krypton.Controls
{
    /// <summary>
    /// Sélecteur combiné avec étiquette à gauche.
    /// </summary>
    [Designer(typeof(Design.LabeledComboBoxDesigner))]
    [DefaultEvent("ValueChanged")]
    public sealed partial class LabeledComboBox : KryptonUserControl
    {
        private bool _listeEnabled = true;
        private System.Type _typeOfValueMember;
        private bool _showLabel = true;
        private string _titre = "Label";
        private bool _comboSizeLocked;
        private bool _resizing;

        /// <summary>
        /// Initializes a new instance of the <see cref="LabeledComboBox"/> class.
        /// </summary>
        public LabeledComboBox()
        {
            InitializeComponent();
            // The combo content takes this control's padding once at construction; later Padding
            // changes are not copied.
            cmbGeneric.StateCommon.ComboBox.Content.Padding = Padding;
            Enabled = true;
            MajCombo();
            // Runs layout once so the height and combo width match the label from the start.
            OnResize(EventArgs.Empty);
        }

        /// <summary>
        /// Occurs when the value is changed.
        /// </summary>
        [Category("Données")]
        [Description("Evènement associé au changement de valeur")]
        [Browsable(true)]
        public event EventHandler ValueChanged;

        private void OnValueChanged(EventArgs e)
   {
        ValueChanged?.Invoke(this, e);
        }

        /// <summary>
        /// Occurs when the initialization of the item list is completed.
        /// </summary>
        [Category("Données")]
        [Description("Evènement associé à la fin de l'initialisation de la liste des valeurs")]
        [Browsable(true)]
        public event EventHandler ItemsListInitialized;

        private void OnItemsListInitialized(EventArgs e)
{
        ItemsListInitialized?.Invoke(this, e);
        ValueChanged?.Invoke(this, e);
   }

        /// <summary>
        /// Focuses on the control.
        /// </summary>
        public new void Focus()
        {
            cmbGeneric.Focus();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            // Layout is recomputed on every paint so the sizes stay right after label text or
            // palette changes made without a resize.
            if (!_resizing)
            {
                OnResize(EventArgs.Empty);
            }
        }

        protected override void OnResize(EventArgs e)
        {
            if (_resizing)
            {
                return;
            }
            // Height always follows the combo's preferred height, so the control cannot be made
            // taller or shorter than one combo line.
            if (Height != cmbGeneric.PreferredSize.Height)
            {
                Height = cmbGeneric.PreferredSize.Height;
            }
            // Width is raised to MinimumWidth; _resizing stops the nested Resize from re-entering
            // this method while Width is being set.
            if (MinimumWidth >= Width)
            {
                _resizing = true;
                Width = MinimumWidth;
                _resizing = false;
            }
            // With Dock Fill the layout engine sizes the combo, so manual placement is only done
            // when the label is shown and the combo is docked right.
            if (cmbGeneric.Dock != DockStyle.Fill)
            {
                // The combo takes the remaining width after the label, e.g. a 200 wide control
                // with a 60 wide label gives a 140 wide combo at x = 60.
                var comboWidth = Width - lblTitre.Width;
                var comboLocation = new Point(lblTitre.Width, 0);
                if (cmbGeneric.Location != comboLocation || cmbGeneric.Width != comboWidth)
                {
                    // Setting Width or Location on the combo raises its Resize, which calls
                    // OnResize again; the flag makes that nested call return at once.
                    _resizing = true;
                    cmbGeneric.Width = comboWidth;
                    cmbGeneric.Location = comboLocation;
                    _resizing = false;
                }
            }
            if (cmbGeneric.PreferredSize.Width > 0)
            {
                cmbGeneric.DropDownWidth = cmbGeneric.PreferredSize.Width;
            }
            base.OnResize(e);
        }

        public override Size GetPreferredSize(Size proposedSize)
        {
            proposedSize.Width = lblTitre.PreferredSize.Width + cmbGeneric.PreferredSize.Width;
            proposedSize.Height = lblTitre.PreferredSize.Height;
            if (proposedSize.Height < cmbGeneric.PreferredSize.Height)
            {
                proposedSize.Height = cmbGeneric.PreferredSize.Height;
            }
            return proposedSize;
        }

        /// <summary>
        /// Gets or sets a value that determines whether the control is enabled.
        /// </summary>
        [Obsolete("Utiliser ListeEnabled à la place de Enabled.")]
        public new bool Enabled
        {
            get { return base.Enabled; }
            set { base.Enabled = value; }
        }

        /// <summary>
        /// Gets or sets a value that determines whether the list is enabled.
        /// </summary>
        [Browsable(true)]
        [Category("Apparence")]
        [DefaultValue(true)]
        [Bindable(true)]
        public bool ListeEnabled
        {
            get { return _listeEnabled; }
            set
            {
                _listeEnabled = value;
                MajControl();
                MajCombo();
            }
        }

        /// <summary>
        /// Gets or sets a value that determines whether the label is visible.
        /// </summary>
        [Browsable(true)]
        [Category("Apparence")]
        [DefaultValue(true)]
        [Bindable(true)]
        public bool ShowLabel
        {
            get { return _showLabel; }
            set
            {
                _showLabel = value;
                MajControl();
            }
        }

        /// <summary>
        /// Gets or sets the title.
        /// </summary>
        [Browsable(true)]
        [Category("Apparence")]
        [DefaultValue("Label")]
        [Bindable(true)]
        public string Titre
        {
            get { return _titre; }
            set
            {
                _titre = value;
                MajControl();
            }
        }

        /// <summary>
        /// Gets or sets the back style type.
        /// </summary>
        [Browsable(true)]
        [Category("Apparence")]
        [DefaultValue(BackStyleType.Form)]
        [Bindable(true)]
        public new BackStyleType BackStyleType
        {
            get { return base.BackStyleType; }
            set
            {
                base.BackStyleType = value;
                MajControl();
            }
        }

        public int MinimumWidth
        {
            get
            {
                // Without a lock the combo keeps at least 45 pixels; with a lock its locked
                // minimum width is used instead, which can be 0.
                var minimumComboWith = _comboSizeLocked ? cmbGeneric.MinimumSize.Width : 45;
                if (!_showLabel)
                {
                    return minimumComboWith;
                }
                // The label width counts only while the label is shown, since a hidden label
                // leaves the whole width to the combo.
                return lblTitre.Width + minimumComboWith;
            }
        }

        /// <summary>
        /// Gets the number of items in the combo box.
        /// </summary>
        [Browsable(false)]
        [Category("Données")]
        [Bindable(false)]
        public int Count
        {
            get { return cmbGeneric.Items == null ? 0 : cmbGeneric.Items.Count; }
        }

        /// <summary>
        /// Gets or sets the selected item in the combo box.
        /// </summary>
        [Browsable(true)]
        [Category("Données")]
        [Bindable(true)]
        [DefaultValue(typeof(object), null)]
        public object SelectedItem
        {
            get { return cmbGeneric.SelectedItem; }
            set { cmbGeneric.SelectedItem = value; }
        }

        /// <summary>
        /// Gets or sets the value of the selected item in the combo box.
        /// </summary>
        [Browsable(false)]
        [Category("Données")]
        [Bindable(true)]
        [DefaultValue(typeof(object), null)]
        public object SelectedValue
        {
            get { return cmbGeneric.SelectedValue; }
            set
            {
                // Ignored in the designer so a serialized value cannot throw or select into an
                // empty list.
                if (DesignMode)
                {
                    return;
                }
                if (_typeOfValueMember != null)
                {
                    // Once a list is loaded, the value must have exactly the runtime type of the
                    // value member; subclasses, boxed conversions and null are all refused.
                    if (value?.GetType() != _typeOfValueMember)
                    {
                        throw new InvalidCastException(string.Format("La valeur '{0}' n'a pas pu être sélectionnée au niveau de liste déroulante '{1}'. Ce type de donnée ({2}) n'est pas compatible avec le type de donnée servant d'identifiant pour la liste ({3}).", value, Name, value?.GetType().FullName, _typeOfValueMember.FullName));
                    }
                }
                cmbGeneric.SelectedValue = value;
            }
        }

        /// <summary>
        /// Gets the text of the selected item in the combo box.
        /// </summary>
        [Browsable(false)]
        [Category("Données")]
        [Bindable(true)]
        public string SelectedText
        {
            get { return cmbGeneric.GetItemText(cmbGeneric.SelectedItem); }
        }

        /// <summary>
        /// Gets the model of the selected item in the combo box.
        /// </summary>
        [Browsable(false)]
        [Category("Données")]
        [Bindable(true)]
        public object SelectedModel
        {
            // Every item is assumed to implement IComboBindableItem; any other item makes this
            // cast throw.
            get { return cmbGeneric.SelectedItem == null ? null : ((IComboBindableItem)cmbGeneric.SelectedItem).Model; }
        }

        private void MajControl()
        {
            if (_showLabel)
            {
                lblTitre.Dock = DockStyle.Left;
                lblTitre.Visible = true;
                cmbGeneric.Dock = DockStyle.Right;
            }
            else
            {
                lblTitre.Dock = DockStyle.None;
                lblTitre.Visible = false;
                cmbGeneric.Dock = DockStyle.Fill;
            }
            lblTitre.Text = _titre;
            OnResize(EventArgs.Empty);
        }

        private void MajCombo()
        {
            if (DesignMode)
            {
                // Always disabled in the designer, whatever ListeEnabled says.
                cmbGeneric.Enabled = false;
            }
            else
            {
                // The combo is enabled only when it has items and ListeEnabled is true, so an
                // empty list always stays disabled.
                cmbGeneric.Enabled = cmbGeneric.Items.Count > 0 && _listeEnabled;
            }
        }

        public void SelectFirstItem()
        {
            if (cmbGeneric.Items.Count > 0)
            {
                cmbGeneric.SelectedIndex = 0;
                // Bindings are pushed to the data source right away so the bound object sees the
                // first item without waiting for focus to leave.
                foreach (Binding binding in DataBindings)
                {
                    binding.WriteValue();
                }
                Validate();
            }
        }

        /// <summary>
        /// Clears the items in the combo box.
        /// </summary>
        public new void Clear()
        {
            // DataSource is cleared before the member names, so the combo never resolves the new
            // empty names against the old items.
            cmbGeneric.DataSource = null;
            cmbGeneric.ValueMember = string.Empty;
            cmbGeneric.DisplayMember = string.Empty;
            // The emptied list has no value type left for SelectedValue to check.
            _typeOfValueMember = null;
            MajCombo();
        }

        /// <summary>
        /// Initializes the combo box with the specified items.
        /// </summary>
        /// <param name="items">The items.</param>
        public void Initialize(System.Collections.Generic.IEnumerable<IComboBindableItem> items)
        {
            Initialize(ListeEnabled, items, null);
        }

        /// <summary>
        /// Initializes the combo box with the specified items and the default selected value.
        /// </summary>
        /// <param name="items">The items.</param>
        /// <param name="defaultSelectedValue">The default selected value.</param>
        public void Initialize(System.Collections.Generic.IEnumerable<IComboBindableItem> items, object defaultSelectedValue)
        {
            Initialize(ListeEnabled, items, defaultSelectedValue);
        }

        /// <summary>
        /// Initializes the combo box with the specified items and enables/disables the list.
        /// </summary>
        /// <param name="enable">if set to <c>true</c>, the list is enabled.</param>
        /// <param name="items">The items.</param>
        public void Initialize(bool enable, System.Collections.Generic.IEnumerable<IComboBindableItem> items)
        {
            Initialize(enable, items, null);
        }

        /// <summary>
        /// Initializes the combo box with the specified items, enables/disables the list, and sets the default selected value.
        /// </summary>
        /// <param name="enable">if set to <c>true</c>, the list is enabled.</param>
        /// <param name="items">The items.</param>
        /// <param name="defaultSelectedValue">The default selected value.</param>
        public void Initialize(bool enable, System.Collections.Generic.IEnumerable<IComboBindableItem> items, object defaultSelectedValue)
        {
            if (items == null)
            {
                throw new ArgumentNullException("items");
            }
            // An empty sequence clears the combo instead of binding, because the first item is
            // needed for the member names and type.
            if (!items.Any())
            {
                Clear();
                return;
            }
            // Member names and the value type come from the first item only; every other item is
            // expected to expose the same members.
            var firstItem = items.ElementAtOrDefault(0);
            // ValueMember and DisplayMember are set before DataSource so the binding uses them
            // when the items are attached.
            cmbGeneric.ValueMember = firstItem.ValueMemberName;
            _typeOfValueMember = firstItem.ValueMemberType;
            cmbGeneric.DisplayMember = firstItem.DisplayMemberName;
            // DataSource takes only a list, so any other sequence is copied into one.
            cmbGeneric.DataSource = items as System.Collections.IList ?? items.ToList();
            // A null default means "select the first item"; a non-null default goes through the
            // type check of SelectedValue and can throw.
            if (defaultSelectedValue == null)
            {
                SelectFirstItem();
            }
            else
            {
                SelectedValue = defaultSelectedValue;
            }
            // Checking first avoids a needless relayout when the state does not change.
            if (ListeEnabled != enable)
            {
                ListeEnabled = enable;
            }
            MajCombo();
            // Raises ItemsListInitialized and then ValueChanged, so listeners see a value change
            // even when the selection did not move.
            OnItemsListInitialized(EventArgs.Empty);
        }

        public void UnlockComboSize()
        {
            LockComboSize(0, 0);
        }

        public void LockComboSize(int minWidth, int maxWidth)
        {
            // Equal bounds are accepted and fix the combo at a single width.
            if (minWidth > maxWidth)
            {
                throw new ArgumentException(WelveLor_Controls.LabeledComboBox_LockComboSize_ArgumentException, "minWidth");
            }
            // 0 and 0 together mean unlocked; a 0 size in MinimumSize or MaximumSize puts no limit
            // on the combo.
            if (minWidth == 0 & maxWidth == 0)
            {
                cmbGeneric.MinimumSize = new Size(0, 0);
                cmbGeneric.MaximumSize = new Size(0, 0);
                _comboSizeLocked = false;
            }
            else
            {
                // Height 0 leaves the height free, so only the width is locked.
                cmbGeneric.MinimumSize = new Size(minWidth, 0);
                cmbGeneric.MaximumSize = new Size(maxWidth, 0);
                _comboSizeLocked = true;
            }
            OnResize(EventArgs.Empty);
        }

        /// <summary>
        /// Gives the selected model of the combo box as the specified type.
        /// </summary>
        /// <typeparam name="T">The type of the selected model.</typeparam>
        /// <returns>The selected model as the specified type.</returns>
        public T GiveSelectedModel<T>()
        {
            // A null selection gives default(T); a model of another type makes the cast throw.
            if (SelectedModel != null)
            {
                return (T)SelectedModel;
            }
            else
            {
                return default(T);
            }
        }

        /// <summary>
        /// Key, focus, text and validation events of the inner combo are raised again on this
        /// control, so handlers attached to it see them.
        /// </summary>
        private void CmbGeneric_KeyDown(object sender, KeyEventArgs e)
        {
            this.OnKeyDown(e);
        }

        private void CmbGeneric_KeyPress(object sender, KeyPressEventArgs e)
        {
            this.OnKeyPress(e);
        }

        private void CmbGeneric_KeyUp(object sender, KeyEventArgs e)
        {
            this.OnKeyUp(e);
        }

        private void CmbGeneric_Enter(object sender, EventArgs e)
        {
            this.OnEnter(e);
        }

        private void CmbGeneric_GotFocus(object sender, EventArgs e)
        {
            this.OnGotFocus(e);
        }

        private void CmbGeneric_Leave(object sender, EventArgs e)
        {
            this.OnLeave(e);
        }

        private void CmbGeneric_TextChanged(object sender, EventArgs e)
        {
            this.OnTextChanged(e);
        }

        private void CmbGeneric_Validated(object sender, EventArgs e)
        {
            this.OnValidated(e);
        }

        private void CmbGeneric_Validating(object sender, CancelEventArgs e)
        {
            this.OnValidating(e);
        }

        /// <summary>
        /// A combo resize, for example from its own size limits, lays out the whole control again.
        /// </summary>
        private void CmbGeneric_Resize(object sender, EventArgs e)
        {
            OnResize(e);
        }

        /// <summary>
        /// ValueChanged follows the selected index, so it also fires when binding or
        /// SelectFirstItem changes the selection.
        /// </summary>
        private void CmbGeneric_SelectedIndexChanged(object sender, EventArgs e)
        {
            OnValueChanged(e);
        }
    }
}
