/*
 * Paints the control's background from the current global Krypton palette according to a back
 * style, pushes that back style down to direct child controls that implement IBackStyleType, and
 * exposes the shared Krypton configuration mode. Dispose is guarded so that subclass cleanup
 * through AdditionnalDispose runs once.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;
using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Krypton.Controls
{
    public class KryptonUserControl : BaseUserControl, IBackStyleType, IKryptonMode
    {
        private BackStyleType _backStyleType;
        private bool _disposed;

        public KryptonUserControl()
        {
            _backStyleType = BackStyleType.Form;
            // This runs before any subclass constructor body, so children added there are synced
            // only when BackStyleType later changes.
            MajChildControls();
        }

        [Browsable(true)]
        [Category("Comportement du contrôle")]
        [DefaultValue(KryptonConfigurationMode.KryptonDefaultMode)]
        [Bindable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public KryptonConfigurationMode KryptonMode
        {
            // Mode lives on the static KryptonConfigurationManager, so setting it on one control
            // changes it for every user of that manager.
            get { return KryptonConfigurationManager.Mode; }
            set { KryptonConfigurationManager.Mode = value; }
        }

        public event EventHandler BackStyleTypeChanged;

        protected virtual void OnBackStyleTypeChanged(EventArgs e)
        {
            if (BackStyleTypeChanged != null)
            {
                BackStyleTypeChanged(this, e);
            }
        }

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
                    // Children are updated first, so the repaint and the event handlers both see
                    // the new style already applied to them.
                    MajChildControls();
                    Refresh();
                    OnBackStyleTypeChanged(EventArgs.Empty);
                }
            }
        }

        private void MajChildControls()
        {
            // Only direct children are visited; deeper controls follow only if a child passes the
            // style on, as GroupBoxPanel does into its Panel.
            foreach (Control item in Controls)
            {
                var backStyleControl = item as IBackStyleType;
                if (backStyleControl != null && backStyleControl.BackStyleType != _backStyleType)
                {
                    backStyleControl.BackStyleType = _backStyleType;
                }
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (e == null) { throw new ArgumentNullException(nameof(e)); }
            base.OnPaint(e);
            // Form maps to FormMain; any other value maps to ControlClient.
            PaletteBackStyle backStyle = _backStyleType == BackStyleType.Form ? PaletteBackStyle.FormMain : PaletteBackStyle.ControlClient;
            using (var back = new SolidBrush(KryptonManager.CurrentGlobalPalette.GetBackColor1(backStyle, PaletteState.Normal)))
            {
                e.Graphics.FillRectangle(back, e.ClipRectangle);
            }
        }

        protected static Padding ContentPadding
        {
            get { return new Padding(2); }
        }

        protected void WriteToDataSource()
        {
            // Pushes each bound property's current value back into its data source.
            foreach (Binding item in DataBindings)
            {
                item.WriteValue();
            }
        }

        protected override void Dispose(bool disposing)
        {
            // A repeated Dispose returns here, so AdditionnalDispose and base.Dispose are not run
            // a second time.
            if (_disposed) return;
            AdditionnalDispose(disposing);
            _disposed = true;
            base.Dispose(disposing);
        }

        protected virtual void AdditionnalDispose(bool disposing)
        { }
    }
}
