namespace GallaTor.Winforms.Krypton.Controls
{
    partial class LabeledComboBox
    {
        private System.ComponentModel.IContainer components;
        private ComponentFactory.Krypton.Toolkit.KryptonComboBox cmbGeneric;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel lblTitre;

        [System.Diagnostics.DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.cmbGeneric = new ComponentFactory.Krypton.Toolkit.KryptonComboBox();
            this.lblTitre = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            ((System.ComponentModel.ISupportInitialize)(this.cmbGeneric)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // cmbGeneric
            this.cmbGeneric.AlwaysActive = false;
            this.cmbGeneric.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbGeneric.DropDownWidth = 80;
            this.cmbGeneric.Location = new System.Drawing.Point(0, 0);
            this.cmbGeneric.Name = "cmbGeneric";
            this.cmbGeneric.Size = new System.Drawing.Size(121, 21);
            this.cmbGeneric.TabIndex = 1;
            this.cmbGeneric.SelectedIndexChanged += new System.EventHandler(this.CmbGeneric_SelectedIndexChanged);
            this.cmbGeneric.TextChanged += new System.EventHandler(this.CmbGeneric_TextChanged);
            this.cmbGeneric.Enter += new System.EventHandler(this.CmbGeneric_Enter);
            this.cmbGeneric.GotFocus += new System.EventHandler(this.CmbGeneric_GotFocus);
            this.cmbGeneric.KeyDown += new System.Windows.Forms.KeyEventHandler(this.CmbGeneric_KeyDown);
            this.cmbGeneric.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.CmbGeneric_KeyPress);
            this.cmbGeneric.KeyUp += new System.Windows.Forms.KeyEventHandler(this.CmbGeneric_KeyUp);
            this.cmbGeneric.Leave += new System.EventHandler(this.CmbGeneric_Leave);
            this.cmbGeneric.Resize += new System.EventHandler(this.CmbGeneric_Resize);
            this.cmbGeneric.Validating += new System.ComponentModel.CancelEventHandler(this.CmbGeneric_Validating);
            this.cmbGeneric.Validated += new System.EventHandler(this.CmbGeneric_Validated);
            // lblTitre
            this.lblTitre.Location = new System.Drawing.Point(0, 0);
            this.lblTitre.Name = "lblTitre";
            this.lblTitre.Size = new System.Drawing.Size(39, 20);
            this.lblTitre.TabIndex = 0;
            this.lblTitre.TabStop = false;
            // LabeledComboBox
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.lblTitre);
            this.Controls.Add(this.cmbGeneric);
            this.Name = "LabeledComboBox";
            ((System.ComponentModel.ISupportInitialize)(this.cmbGeneric)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
