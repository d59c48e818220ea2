using System;
using System.ComponentModel;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;

namespace GallaTor.Winforms.Krypton.Controls
{
    /// <summary>
    /// Represents a control that displays a frame around a group of controls with an optional caption.
    /// </summary>
    public sealed class GroupBoxPanel : KryptonGroupBox, IBackStyleType
    {
        private BackStyleType _backStyleType;

        /// <summary>
        /// Initializes a new instance of the <see cref="GroupBoxPanel"/> class.
        /// </summary>
        public GroupBoxPanel()
        {
            _backStyleType = BackStyleType.Form;
            // Style and children are set here because the field is assigned directly and the
            // setter's equality test would skip the first update.
            MajBackStyle();
            MajChildControls();
        }

        /// <summary>
        /// Occurs when the back style type changes.
        /// </summary>
        public event EventHandler BackStyleTypeChanged;

        private void OnBackStyleTypeChanged(EventArgs e)
        {
            BackStyleTypeChanged?.Invoke(this, e);
        }

        /// <summary>
        /// Gets or sets the back style type.
        /// </summary>
        [Browsable(true)]
        [Category("Apparence")]
        [DefaultValue(BackStyleType.Form)]
        [Bindable(false)]
        public BackStyleType BackStyleType
        {
            get
            {
                return _backStyleType;
            }
            set
            {
                if (value != _backStyleType)
                {
                    _backStyleType = value;
                    // The group's own style is set before the children so both match when the
                    // change event is raised.
                    MajBackStyle();
                    MajChildControls();
                    OnBackStyleTypeChanged(EventArgs.Empty);
                    Refresh();
                }
            }
        }

        /// <summary>
        /// Gets or sets the back style of the group box.
        /// </summary>
        [Browsable(false)]
        [Category("Apparence")]
        [Bindable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public new PaletteBackStyle GroupBackStyle
        {
            get { return base.GroupBackStyle; }
            set { base.GroupBackStyle = value; }
        }

        /// <summary>
        /// Form maps to the FormMain palette style, every other value to ControlClient.
        /// </summary>
        private void MajBackStyle()
        {
            GroupBackStyle = _backStyleType == BackStyleType.Form
                ? PaletteBackStyle.FormMain
                : PaletteBackStyle.ControlClient;
        }

        /// <summary>
        /// Only direct children of the inner panel are updated; a nested child that implements
        /// IBackStyleType passes the style on to its own children in turn.
        /// </summary>
        private void MajChildControls()
        {
            foreach (Control item in Panel.Controls)
            {
                var backStyleControl = item as IBackStyleType;
                // Children already on the right style are skipped so they do not raise their own
                // change event.
                if (backStyleControl != null && backStyleControl.BackStyleType != _backStyleType)
                {
                    backStyleControl.BackStyleType = _backStyleType;
                }
            }
        }
    }
}
