using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ComponentFactory.Krypton.Toolkit;

namespace GallaTor.Winforms.Krypton.Controls
{
	public sealed partial class LabeledTextBox : KryptonUserControl
	{
		private System.ComponentModel.IContainer components;

		private bool _showLabel;
		private global::ComponentFactory.Krypton.Toolkit.KryptonLabel lblTitre;
		private global::ComponentFactory.Krypton.Toolkit.KryptonTextBox txtGeneric;

		[System.Diagnostics.DebuggerNonUserCode()]
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			lblTitre = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
			txtGeneric = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
			((System.ComponentModel.ISupportInitialize)this).BeginInit();
			SuspendLayout();
			lblTitre.Dock = System.Windows.Forms.DockStyle.Left;
			lblTitre.Location = new System.Drawing.Point(0, 0);
			lblTitre.Name = "lblTitre";
			lblTitre.Size = new System.Drawing.Size(39, 20);
			lblTitre.StateCommon.Padding = new System.Windows.Forms.Padding(-1, 3, -1, -1);
			lblTitre.StateCommon.ShortText.ImageStyle = global::ComponentFactory.Krypton.Toolkit.PaletteImageStyle.Inherit;
			lblTitre.StateCommon.ShortText.TextV = global::ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Inherit;
			lblTitre.StateCommon.ShortText.Trim = global::ComponentFactory.Krypton.Toolkit.PaletteTextTrim.Inherit;
			lblTitre.TabIndex = 2;
			lblTitre.TabStop = false;
			txtGeneric.Dock = System.Windows.Forms.DockStyle.Fill;
			txtGeneric.Location = new System.Drawing.Point(39, 0);
			txtGeneric.MinimumSize = new System.Drawing.Size(40, 0);
			txtGeneric.Name = "txtGeneric";
			txtGeneric.Size = new System.Drawing.Size(118, 23);
			txtGeneric.TabIndex = 3;
			txtGeneric.TextChanged += TxtGeneric_TextChanged;
			txtGeneric.Enter += TxtGeneric_Enter;
			txtGeneric.GotFocus += TxtGeneric_GotFocus;
			txtGeneric.KeyDown += TxtGeneric_KeyDown;
			txtGeneric.KeyPress += TxtGeneric_KeyPress;
			txtGeneric.KeyUp += TxtGeneric_KeyUp;
			txtGeneric.Leave += TxtGeneric_Leave;
			txtGeneric.LostFocus += TxtGeneric_LostFocus;
			txtGeneric.Resize += TxtGeneric_Resize;
			txtGeneric.Validating += TxtGeneric_Validating;
			txtGeneric.Validated += TxtGeneric_Validated;
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			Controls.Add(txtGeneric);
			Controls.Add(lblTitre);
			Font = new System.Drawing.Font("Arial", 8.25f);
			Name = "LabeledTextBox";
			Size = new System.Drawing.Size(157, 20);
			((System.ComponentModel.ISupportInitialize)this).EndInit();
			ResumeLayout(false);
			PerformLayout();
		}
	}
}
