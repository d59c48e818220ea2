namespace GallaTor.Winforms.Krypton.Controls {
  partial class AnneeSelector {
    /// <summary> 
    /// Variable nécessaire au concepteur.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    /// <summary> 
    /// Nettoyage des ressources utilisées.
    /// </summary>
    /// <param name="disposing">true si les ressources managées doivent être supprimées ; sinon, false.</param>
    [System.Diagnostics.DebuggerNonUserCode]
    protected override void Dispose(bool disposing) {
      if (disposing && (components != null)) {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

        #region Code généré par le Concepteur de composants

        /// <summary> 
        /// Méthode requise pour la prise en charge du concepteur - ne modifiez pas 
        /// le contenu de cette méthode avec l'éditeur de code.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent() {
            this.cmbAnnee = new GallaTor.Winforms.Krypton.Controls.LabeledComboBox();
            ((System.ComponentModel.ISupportInitialize)(this.cmbAnnee)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this)).BeginInit();
            this.SuspendLayout();
            // 
            // cmbAnnee
            // 
            this.cmbAnnee.Dock = System.Windows.Forms.DockStyle.Fill;
            this.cmbAnnee.Location = new System.Drawing.Point(0, 0);
            this.cmbAnnee.Name = "cmbAnnee";
            this.cmbAnnee.Size = new System.Drawing.Size(175, 21);
            this.cmbAnnee.TabIndex = 0;
            this.cmbAnnee.Titre = "Année";
            this.cmbAnnee.ValueChanged += new System.EventHandler(this.CmbAnnee_ValueChanged);
            this.cmbAnnee.ItemsListInitialized += new System.EventHandler(this.CmbAnnee_ItemsListInitialized);
            // 
            // AnneeSelector
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.cmbAnnee);
            this.Name = "AnneeSelector";
            this.Size = new System.Drawing.Size(175, 21);
            ((System.ComponentModel.ISupportInitialize)(this.cmbAnnee)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
        private LabeledComboBox cmbAnnee;
    }
}
