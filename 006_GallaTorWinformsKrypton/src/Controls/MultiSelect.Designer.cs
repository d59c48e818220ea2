using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

using ComponentFactory.Krypton.Toolkit;

using GallaTor.Winforms;

namespace GallaTor.Winforms.Krypton.Controls
{
	public sealed partial class MultiSelect : KryptonUserControl
	{
		private System.ComponentModel.IContainer components;

		private int _linkedElementsCount;
		private global::ComponentFactory.Krypton.Toolkit.KryptonButton btnSelectAll;
		private global::ComponentFactory.Krypton.Toolkit.KryptonButton btnSelectNone;
		private global::ComponentFactory.Krypton.Toolkit.KryptonPanel panMain;

		[DebuggerNonUserCode()]
		override protected void Dispose(bool disposing)
		{
			try
			{
				if (disposing && components != null)
				{
					components.Dispose();
				}
			}
			finally
			{
				base.Dispose(disposing);
			}
		}

		[DebuggerStepThrough()]
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(MultiSelect));
			this.panMain = new ComponentFactory.Krypton.Toolkit.KryptonPanel();
			this.btnSelectAll = new ComponentFactory.Krypton.Toolkit.KryptonButton();
			this.btnSelectNone = new ComponentFactory.Krypton.Toolkit.KryptonButton();
			((System.ComponentModel.ISupportInitialize)this.panMain).BeginInit();
			this.panMain.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)this).BeginInit();
			this.SuspendLayout();
			//
			//panMain
			//
			this.panMain.Controls.Add(this.btnSelectAll);
			this.panMain.Controls.Add(this.btnSelectNone);
			this.panMain.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panMain.Location = new System.Drawing.Point(0, 0);
			this.panMain.Name = "panMain";
			this.panMain.PanelBackStyle = global::ComponentFactory.Krypton.Toolkit.PaletteBackStyle.Control;
			this.panMain.Size = new System.Drawing.Size(50, 25);
			this.panMain.TabIndex = 0;
			//
			//btnSelectAll
			//
			this.btnSelectAll.Dock = System.Windows.Forms.DockStyle.Right;
			this.btnSelectAll.Location = new System.Drawing.Point(25, 0);
			this.btnSelectAll.Name = "btnSelectAll";
			this.btnSelectAll.Size = new System.Drawing.Size(25, 25);
			this.btnSelectAll.StateCommon.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)(ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right));
			this.btnSelectAll.StateCommon.Border.ImageStyle = global::ComponentFactory.Krypton.Toolkit.PaletteImageStyle.Inherit;
			this.btnSelectAll.TabIndex = 0;
			this.btnSelectAll.Values.Image = ((System.Drawing.Image)(resources.GetObject("btnSelectAll.Values.Image")));
			this.btnSelectAll.Values.Text = "";
			this.btnSelectAll.Click += BtnSelectAll_Click;
			//
			//btnSelectNone
			//
			this.btnSelectNone.Dock = System.Windows.Forms.DockStyle.Left;
			this.btnSelectNone.Location = new System.Drawing.Point(0, 0);
			this.btnSelectNone.Name = "btnSelectNone";
			this.btnSelectNone.Size = new System.Drawing.Size(25, 25);
			this.btnSelectNone.StateCommon.Border.DrawBorders = ((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)(ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left | ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom));
			this.btnSelectNone.StateCommon.Border.ImageStyle = global::ComponentFactory.Krypton.Toolkit.PaletteImageStyle.Inherit;
			this.btnSelectNone.TabIndex = 1;
			this.btnSelectNone.Values.Image = ((System.Drawing.Image)(resources.GetObject("btnSelectNone.Values.Image")));
			this.btnSelectNone.Values.Text = "";
			this.btnSelectNone.Click += BtnSelectNone_Click;
			//
			//MultiSelect
			//
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			this.Controls.Add(this.panMain);
			this.MaximumSize = new System.Drawing.Size(50, 25);
			this.MinimumSize = new System.Drawing.Size(50, 25);
			this.Name = "MultiSelect";
			this.Size = new System.Drawing.Size(50, 25);
			((System.ComponentModel.ISupportInitialize)this.panMain).EndInit();
			this.panMain.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)this).EndInit();
			this.ResumeLayout(false);
		}
	}
}
