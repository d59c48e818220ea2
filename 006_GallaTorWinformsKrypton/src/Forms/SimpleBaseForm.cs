/*
 * A Krypton form base class that adds placement-aware Show/ShowDialog overloads, a nestable redraw
 * freeze, a palette-coloured background, load and move notifications, and a helper for adding grid
 * text columns. Each Show overload first checks InternalShowFormAllowed, then asks PlaceForm for a
 * position. PlaceForm may also attach the form to an MDI owner and switch StartPosition to Manual.
 * The non-dialog overloads apply the position after showing, and the dialog overloads apply it
 * before, because ShowDialog blocks until the dialog closes. KryptonMode reads and writes a static
 * configuration manager, so setting it on one form affects every form.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Resources;
using System.Windows.Forms;

using ComponentFactory.Krypton.Toolkit;

using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Krypton.Forms
{
    public class SimpleBaseForm : ExtendedKryptonForm, IKryptonMode, IShowWinform
    {
        /// <summary>
        /// Nesting depth of SuspendRefresh calls; redraw is off while this is above zero.
        /// </summary>
        private int _paintFrozen = 0;
        /// <summary>
        /// Window message sent with wParam 0 to stop redrawing and with wParam 1 to restart it.
        /// </summary>
        private const int W_SETREDRAW = 0x000B;
        private IContainer components = null;

        public event EventHandler FormLoaded;

        protected virtual void OnFormLoaded(EventArgs e)
        {
            this.FormLoaded?.Invoke(this, e);
        }

        public event EventHandler FormMoved;

        protected virtual void OnFormMoved(EventArgs e)
        {
            this.FormMoved?.Invoke(this, e);
        }

        public SimpleBaseForm()
            : base()
        {
            this.InitializeComponent();
            this.InternalShowFormAllowed = true;
        }

        /// <summary>
        /// Backed by KryptonConfigurationManager.Mode rather than a field. Its designer
        /// serialization is hidden, so the value is not written into each form's designer code.
        /// </summary>
        [Browsable(true), Category("Comportement du contrôle"), DefaultValue(KryptonConfigurationMode.KryptonDefaultMode),
        Bindable(true), DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden)]
        public new KryptonConfigurationMode KryptonMode
        {
            get { return KryptonConfigurationManager.Mode; }
            set { KryptonConfigurationManager.Mode = value; }
        }

        /// <summary>
        /// Set only in OnLoad at runtime and never reset.
        /// </summary>
        [Browsable(false)]
        public bool Loaded { get; private set; }

        [Browsable(true), Category("Debugging"), Bindable(true)]
        public bool IsDesignMode
        {
            get { return this.DesignMode; }
        }

        /// <summary>
        /// True when either the base flag or LicenseManager reports a non-runtime usage mode. This
        /// combined check governs OnLoad notification and PlaceForm.
        /// </summary>
        protected bool DesignMode
        {
            get
            {
                if (base.DesignMode)
                {
                    return true;
                }
                else if (LicenseManager.UsageMode != LicenseUsageMode.Runtime)
                {
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// The base OnLoad runs first, so the Load handlers have finished before FormLoaded is
        /// raised. Neither the flag nor the event is set or raised at design time.
        /// </summary>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);

            if (!this.DesignMode)
            {
                this.Loaded = true;
                this.OnFormLoaded(EventArgs.Empty);
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (e == null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            // An MDI container's client area is covered by the MDI client control, so only other
            // windows get the palette fill. Only the clip rectangle is filled, which keeps
            // repaints small. The fill comes first, so what Paint handlers draw stays on top.
            if (!this.IsMdiContainer)
            {
                // The colour is read from the current global palette on every paint, so a palette
                // change shows up on the next repaint. The brush is disposed each time.
                using (var br1 = new SolidBrush(KryptonManager.CurrentGlobalPalette.GetBackColor1(PaletteBackStyle.PanelAlternate, PaletteState.Normal)))
                {
                    e.Graphics.FillRectangle(br1, e.ClipRectangle);
                }
            }
            base.OnPaint(e);
        }

        /// <summary>
        /// Wrappers that route through virtual methods, so a subclass can change how the busy state
        /// is shown.
        /// </summary>
        protected void CursorSetHourglass()
        {
            this.OnCursorSetHourglass(EventArgs.Empty);
        }

        protected void CursorSetDefaut()
        {
            this.OnCursorSetDefaut(EventArgs.Empty);
        }

        protected virtual void OnCursorSetDefaut(EventArgs e)
        {
            this.Cursor = Cursors.Default;
        }

        protected virtual void OnCursorSetHourglass(EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;
        }

        #region IShowWinform Interface
        /// <summary>
        /// When a subclass clears this, every Show overload becomes a no-op and every ShowDialog
        /// overload returns DialogResult.None.
        /// </summary>
        protected bool InternalShowFormAllowed { get; set; }

        public bool ShowFormAllowed
        {
            get { return this.InternalShowFormAllowed; }
        }

        [Obsolete("Utilisez plutôt la surcharge Show(eInitPos As InitialFormPosition)")]
        public new void Show()
        {
            if (!this.InternalShowFormAllowed)
            {
                return;
            }

            var pt = this.PlaceForm(InitialFormPosition.None, null);
            // Point.Empty from PlaceForm means no placement, so the location the form got from
            // Show is kept.
            base.Show();
            if (pt != Point.Empty)
            {
                this.SetDesktopLocation(pt.X, pt.Y);
            }
        }

        [Obsolete("Utilisez plutôt la surcharge Show(eInitPos As InitialFormPosition, owner As IWin32Window)")]
        public new void Show(IWin32Window owner)
        {
            if (!this.InternalShowFormAllowed)
            {
                return;
            }

            if (owner == null)
            {
                throw new ArgumentNullException(nameof(owner));
            }

            var pt = this.PlaceForm(InitialFormPosition.None, owner);
            // When PlaceForm has attached the form to an MDI parent, the parameterless Show is
            // used; the owner is passed only to top-level forms.
            if (this.MdiParent == null)
            {
                base.Show(owner);
            }
            else
            {
                base.Show();
            }
            if (pt != Point.Empty)
            {
                this.SetDesktopLocation(pt.X, pt.Y);
            }
        }

        public void Show(InitialFormPosition eInitPos)
        {
            if (!this.InternalShowFormAllowed)
            {
                return;
            }

            var pt = this.PlaceForm(eInitPos, null);
            base.Show();
            if (pt != Point.Empty)
            {
                this.SetDesktopLocation(pt.X, pt.Y);
            }
        }

        public void Show(InitialFormPosition eInitPos, IWin32Window owner)
        {
            if (!this.InternalShowFormAllowed)
            {
                return;
            }

            if (owner == null)
            {
                throw new ArgumentNullException(nameof(owner));
            }

            var pt = this.PlaceForm(eInitPos, owner);
            if (this.MdiParent == null)
            {
                base.Show(owner);
            }
            else
            {
                base.Show();
            }
            if (pt != Point.Empty)
            {
                this.SetDesktopLocation(pt.X, pt.Y);
            }
        }

        [Obsolete("Utilisez plutôt la surcharge ShowDialog(eInitPos As InitialFormPosition)")]
        public new DialogResult ShowDialog()
        {
            // The allowed flag is checked before any placement, so a disallowed call changes
            // neither MdiParent nor StartPosition.
            if (!this.InternalShowFormAllowed)
            {
                return DialogResult.None;
            }

            var pt = this.PlaceForm(InitialFormPosition.None, null);
            // The location is set before base.ShowDialog, because that call returns only after the
            // dialog closes.
            if (pt != Point.Empty)
            {
                this.SetDesktopLocation(pt.X, pt.Y);
            }
            var dialogResult = base.ShowDialog();
            return dialogResult;
        }

        [Obsolete("Utilisez plutôt la surcharge ShowDialog(eInitPos As InitialFormPosition, owner As IWin32Window)")]
        public new DialogResult ShowDialog(IWin32Window owner)
        {
            // The owner is checked before the allowed flag here, unlike in Show(owner). So a null
            // owner throws even when showing is disallowed.
            if (owner == null)
            {
                throw new ArgumentNullException(nameof(owner));
            }

            if (!this.InternalShowFormAllowed)
            {
                return DialogResult.None;
            }

            var pt = this.PlaceForm(InitialFormPosition.None, owner);
            if (pt != Point.Empty)
            {
                this.SetDesktopLocation(pt.X, pt.Y);
            }
            var dialogResult = base.ShowDialog(owner);
            return dialogResult;
        }

        public DialogResult ShowDialog(InitialFormPosition eInitPos)
        {
            if (!this.InternalShowFormAllowed)
            {
                return DialogResult.None;
            }

            var pt = this.PlaceForm(eInitPos, null);
            if (pt != Point.Empty)
            {
                this.SetDesktopLocation(pt.X, pt.Y);
            }
            // Passes the current Owner property, which may be null.
            var dialogResult = base.ShowDialog(this.Owner);
            return dialogResult;
        }

        public DialogResult ShowDialog(InitialFormPosition eInitPos, IWin32Window owner)
        {
            if (owner == null)
            {
                throw new ArgumentNullException(nameof(owner));
            }

            if (!this.InternalShowFormAllowed)
            {
                return DialogResult.None;
            }

            var pt = this.PlaceForm(eInitPos, owner);
            if (pt != Point.Empty)
            {
                this.SetDesktopLocation(pt.X, pt.Y);
            }
            var dialogResult = base.ShowDialog(owner);
            return dialogResult;
        }
        #endregion

        protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
        {
            base.SetBoundsCore(x, y, width, height, specified);
            // Raised after every bounds change, size-only ones included. The event is invoked
            // directly, so an override of OnFormMoved does not run from here.
            this.FormMoved?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Normalises the requested position, then computes a desktop or MDI-client point. An
        /// MDI-container owner becomes MdiParent, and ParentCenter then turns into CenterMdi.
        /// ParentCenter without a Form owner, or CenterMdi without an MdiParent, falls back to
        /// None. Example: the owner is a plain form 800x600 at (100,50) and this form is 400x300,
        /// so the result is (300,200).
        /// </summary>
        private Point PlaceForm(InitialFormPosition eInitPos, IWin32Window owner)
        {
            /* CENTERPARENT = 1
             * CENTERMDIPARENT = 2
             */
            var sg = owner as Form;

            // dans le cas d'un mdi
            if (sg != null && sg.IsMdiContainer)
            {
                this.MdiParent = sg;
            }

            if (sg == null & eInitPos == InitialFormPosition.ParentCenter)
            {
                eInitPos = InitialFormPosition.None;
            }

            if (sg != null && sg.IsMdiContainer && eInitPos == InitialFormPosition.ParentCenter)
            {
                eInitPos = InitialFormPosition.CenterMdi;
            }

            if (this.MdiParent == null & eInitPos == InitialFormPosition.CenterMdi)
            {
                eInitPos = InitialFormPosition.None;
            }

            // In design mode this returns new Point(), which equals Point.Empty, so callers apply
            // no position.
            if (!this.DesignMode)
            {
                var left = 0;
                var top = 0;

                int formWidthDiff;
                int formHeightDiff;
                var wa = SystemInformation.WorkingArea;

                switch (eInitPos)
                {
                    case InitialFormPosition.ParentCenter:
                        // The integer division happens before Convert.ToInt32, so odd differences
                        // truncate: (801-400)/2 gives 200.
                        formWidthDiff = Convert.ToInt32((sg.Width - this.Width) / 2);
                        formHeightDiff = Convert.ToInt32((sg.Height - this.Height) / 2);

                        left = sg.DesktopBounds.Left + formWidthDiff;
                        top = sg.DesktopBounds.Top + formHeightDiff;
                        break;
                    case InitialFormPosition.CenterMdi:
                        var f = this.MdiParent;
                        var statusStripHeight = 0;
                        // Only the first StatusStrip among the parent's direct child controls is
                        // counted.
                        foreach (Control p in f.Controls)
                        {
                            if (p is StatusStrip)
                            {
                                statusStripHeight = p.Height;
                                break;
                            }
                        }

                        // Coordinates are relative to the MDI parent's client area, not the
                        // screen. The menu strip and status strip heights, where the parent has
                        // them, are taken off the height before centring.
                        left = Convert.ToInt32((f.ClientRectangle.Width - this.Width) / 2);
                        // The division by 2.0 yields a double, which Convert.ToInt32 rounds to the
                        // nearest even integer: 200.5 gives 200 and 201.5 gives 202.
                        top = Convert.ToInt32((f.ClientRectangle.Height - (f.MainMenuStrip?.Height ?? 0) - statusStripHeight - this.Height) / 2.0D);
                        break;
                    case InitialFormPosition.Center:
                        // Centres on the size of the primary display's working area.
                        left = Convert.ToInt32((wa.Width - this.Width) / 2);
                        top = Convert.ToInt32((wa.Height - this.Height) / 2);
                        break;
                    case InitialFormPosition.None:
                        break;
                    default:
                        break;
                }

                if (eInitPos != InitialFormPosition.None)
                {
                    // Clamping to at least 1 stops negative offsets when this form is larger than
                    // the area. It also ensures a real placement never equals Point.Empty, which
                    // callers read as no placement.
                    if (left < 1)
                    {
                        left = 1;
                    }
                    if (top < 1)
                    {
                        top = 1;
                    }
                    // The computed place wins over the designer's StartPosition.
                    this.StartPosition = FormStartPosition.Manual;
                    return new Point(left, top);
                }
                return Point.Empty;
            }
            return new Point();
        }

        #region SuspendsRefresh Interface
        [Browsable(false)]
        public bool PaintingSuspend
        {
            // True while any SuspendRefresh call has not yet been matched by a ResumeRefresh.
            get { return this._paintFrozen > 0; }
        }

        protected void SuspendRefresh()
        {
            // When there is no handle or the form is hidden, nothing is counted. Only the
            // outermost call sends the message, and it goes straight to WndProc.
            if (this.IsHandleCreated && this.Visible)
            {
                if (this._paintFrozen == 0)
                {
                    this._paintFrozen += 1;
                    var msg = Message.Create(this.Handle, W_SETREDRAW, new IntPtr(0), new IntPtr(0));
                    this.WndProc(ref msg);
                }
                else
                {
                    this._paintFrozen += 1;
                }
            }
        }

        protected void ResumeRefresh()
        {
            // Extra calls at zero are ignored. Only the call that brings the count back to zero
            // re-enables redraw. It then invalidates the form and its children, since nothing was
            // painted while frozen.
            if (this._paintFrozen == 0)
            {
                return;
            }

            this._paintFrozen -= 1;
            if (this._paintFrozen == 0)
            {
                var msg = Message.Create(this.Handle, W_SETREDRAW, new IntPtr(1), new IntPtr(0));
                this.WndProc(ref msg);
                this.Invalidate(true);
            }
        }
        #endregion

        /// <summary>
        /// Adds a text column bound to fieldName with automatic sorting. The bold font is derived
        /// from InheritedStyle.Font after the column is added, so it is based on the grid's
        /// inherited font.
        /// </summary>
        protected static void CreateColumn(DataGridView dGrid, string fieldName, string title, int width
                , bool frozen, bool readOnly, string format
                , DataGridViewContentAlignment align, bool bold)
        {
            if (dGrid == null)
            {
                throw new ArgumentNullException(nameof(dGrid));
            }

            using (var c = new DataGridViewTextBoxColumn())
            {
                c.ReadOnly = readOnly;
                c.Frozen = frozen;
                c.SortMode = DataGridViewColumnSortMode.Automatic;
                c.DataPropertyName = fieldName;
                c.HeaderText = title;
                c.Width = width;
                c.DefaultCellStyle.Format = format;
                c.DefaultCellStyle.Alignment = align;
                dGrid.Columns.Add(c);

                if (bold)
                {
                    Font cellStyleFont = new Font(c.InheritedStyle.Font, FontStyle.Bold);
                    c.DefaultCellStyle.Font = cellStyleFont;
                }
            }
        }

        #region Component Designer généré code
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer components container, if one was created, before the base
            // form's own cleanup.
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // SimpleBaseForm
            // 
            this.AutoScaleMode = AutoScaleMode.Inherit;
            this.ClientSize = new Size(374, 332);
            this.Name = "SimpleBaseForm";
            this.ResumeLayout(false);
        }
        #endregion
    }
}
