/*
 * A fixed 50×25 pair of buttons that raises SelectAll or SelectNone when clicked. Both buttons are
 * enabled only while LinkedElementsCount is above zero. The count setter re-applies that rule each
 * time it is set.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using ComponentFactory.Krypton.Toolkit;

using GallaTor.Winforms;

namespace GallaTor.Winforms.Krypton.Controls
{
	public sealed partial class MultiSelect : KryptonUserControl
	{
		#region " Constructeurs "

		public MultiSelect() : base()
		{
			InitializeComponent();

			// In the designer both buttons stay enabled; at run time they start disabled, because
			// the count starts at 0.
			if (!DesignMode)
			{
				MajControl();
			}
			else
			{
				this.btnSelectNone.Enabled = true;
				this.btnSelectAll.Enabled = true;
			}
		}

		#endregion

		#region " Events "

		public event EventHandler SelectNone;
		private void OnSelectNone(EventArgs e)
		{
			// The handler is copied to a local first, so a subscriber removed between the null
			// check and the call cannot cause a null invocation.
			var evt = SelectNone;
			if (evt != null)
				evt(this, e);
		}

		public event EventHandler SelectAll;
		private void OnSelectAll(EventArgs e)
		{
			var evt = SelectAll;
			if (evt != null)
				evt(this, e);
		}

		#endregion

		#region " Propriétés "

		[Browsable(true), Category("Données"), DefaultValue(0), Bindable(true)]
		public int LinkedElementsCount
		{
			get
			{
				return _linkedElementsCount;
			}
			set
			{
				_linkedElementsCount = value;
				MajControl();
			}
		}
		#endregion

		#region " Methodes "

		private void MajControl()
		{
			// Zero or negative counts disable both buttons; for example, setting 3 enables them
			// and setting 0 disables them again.
			if (_linkedElementsCount > 0)
			{
				this.btnSelectNone.Enabled = true;
				this.btnSelectAll.Enabled = true;
			}
			else
			{
				this.btnSelectNone.Enabled = false;
				this.btnSelectAll.Enabled = false;
			}
		}

		#endregion

		#region " Evenements "

		private void BtnSelectNone_Click(object sender, EventArgs e)
		{
			OnSelectNone(EventArgs.Empty);
		}

		private void BtnSelectAll_Click(object sender, EventArgs e)
		{
			OnSelectAll(EventArgs.Empty);
		}

		#endregion

	}
}
