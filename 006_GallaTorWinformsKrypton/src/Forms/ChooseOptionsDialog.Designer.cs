namespace GallaTor.Winforms.Krypton.Forms {
    public sealed partial class ChooseOptionsDialog {
        /// <summary>
        /// Variable nécessaire au concepteur.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Nettoyage des ressources utilisées.
        /// </summary>
        /// <param name="disposing">true si les ressources managées doivent être supprimées ; sinon, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Code généré par le Concepteur Windows Form

        /// <summary>
        /// Méthode requise pour la prise en charge du concepteur - ne modifiez pas
        /// le contenu de cette méthode avec l'éditeur de code.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ChooseOptionsDialog));
            this.cklOptions = new ComponentFactory.Krypton.Toolkit.KryptonCheckedListBox();
            this.label1 = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            this.btnOK = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            this.multiSelect1 = new GallaTor.Winforms.Krypton.Controls.MultiSelect();
            this.btnAnnuler = new ComponentFactory.Krypton.Toolkit.KryptonButton();
            ((System.ComponentModel.ISupportInitialize)(this.multiSelect1)).BeginInit();
            this.SuspendLayout();
            // 
            // cklOptions
            // 
            this.cklOptions.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.cklOptions.CheckOnClick = true;
            this.cklOptions.FormattingEnabled = true;
            this.cklOptions.Location = new System.Drawing.Point(10, 30);
            this.cklOptions.Name = "cklOptions";
            this.cklOptions.Size = new System.Drawing.Size(510, 184);
            this.cklOptions.TabIndex = 5;
            this.cklOptions.SelectedValueChanged += new System.EventHandler(this.Ckl_Options_SelectedValueChanged);
            // 
            // label1
            // 
            this.label1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.label1.Location = new System.Drawing.Point(12, 9);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(44, 16);
            this.label1.TabIndex = 6;
            this.label1.Values.Text = "Label1";
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.Location = new System.Drawing.Point(444, 220);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(76, 25);
            this.btnOK.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near;
            this.btnOK.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far;
            this.btnOK.TabIndex = 7;
            this.btnOK.Values.Image = ((System.Drawing.Image)(resources.GetObject("btnOK.Values.Image")));
            this.btnOK.Values.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.Btn_OK_Click);
            // 
            // multiSelect1
            // 
            this.multiSelect1.Location = new System.Drawing.Point(13, 221);
            this.multiSelect1.MaximumSize = new System.Drawing.Size(50, 25);
            this.multiSelect1.MinimumSize = new System.Drawing.Size(50, 25);
            this.multiSelect1.Name = "multiSelect1";
            this.multiSelect1.Size = new System.Drawing.Size(50, 25);
            this.multiSelect1.TabIndex = 9;
            this.multiSelect1.SelectNone += new System.EventHandler(this.MultiSelect1_SelectNone);
            this.multiSelect1.SelectAll += new System.EventHandler(this.MultiSelect1_SelectAll);
            // 
            // btnAnnuler
            // 
            this.btnAnnuler.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnAnnuler.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.btnAnnuler.Location = new System.Drawing.Point(362, 221);
            this.btnAnnuler.Name = "btnAnnuler";
            this.btnAnnuler.Size = new System.Drawing.Size(76, 25);
            this.btnAnnuler.StateCommon.Content.Image.ImageH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near;
            this.btnAnnuler.StateCommon.Content.ShortText.TextH = ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Far;
            this.btnAnnuler.TabIndex = 10;
            this.btnAnnuler.Values.Image = ((System.Drawing.Image)(resources.GetObject("btnAnnuler.Values.Image")));
            this.btnAnnuler.Values.Text = "Annuler";
            this.btnAnnuler.Click += new System.EventHandler(this.Btn_Annuler_Click);
            // 
            // ChooseOptionsDialog
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(527, 252);
            this.ControlBox = false;
            this.Controls.Add(this.btnAnnuler);
            this.Controls.Add(this.multiSelect1);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.cklOptions);
            this.Cursor = System.Windows.Forms.Cursors.Default;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ChooseOptionsDialog";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "F_CheckOptions";
            this.TopMost = true;
            this.Load += new System.EventHandler(this.Form_Load);
            ((System.ComponentModel.ISupportInitialize)(this.multiSelect1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private ComponentFactory.Krypton.Toolkit.KryptonCheckedListBox cklOptions;
        private ComponentFactory.Krypton.Toolkit.KryptonLabel label1;
        private ComponentFactory.Krypton.Toolkit.KryptonButton btnOK;
        private Controls.MultiSelect multiSelect1;
        private ComponentFactory.Krypton.Toolkit.KryptonButton btnAnnuler;
    }
}
