using System;
using System.Windows.Forms;
using System.Drawing;

namespace GallaTor.Winforms.Krypton.Controls
{
    partial class LabeledDecimalTextBox
    {
        // UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();

            base.Dispose(disposing);
        }

        // Requis par le Concepteur de formulaires Windows
        private System.ComponentModel.IContainer components;

        // REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        // Elle peut être modifiée en utilisant le Concepteur Windows Form.  
        // Ne la modifiez pas en utilisant l'éditeur de code.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            lblTitre = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            txtGeneric = new DecimalTextBox();
            ((System.ComponentModel.ISupportInitialize)txtGeneric).BeginInit();
            ((System.ComponentModel.ISupportInitialize)this).BeginInit();
            SuspendLayout();
            // 
            // lblTitre
            // 
            this.lblTitre.Dock = DockStyle.Left;
            this.lblTitre.Location = new Point(0, 0);
            this.lblTitre.Name = "lblTitre";
            this.lblTitre.Size = new Size(39, 23);
            this.lblTitre.TabIndex = 2;
            this.lblTitre.TabStop = false;
            // 
            // txtGeneric
            // 
            this.txtGeneric.ContentBackColor = Color.Empty;
            this.txtGeneric.Dock = DockStyle.Right;
            this.txtGeneric.ErrorContentBackColor = Color.LightSalmon;
            this.txtGeneric.ErrorTextColor = Color.Red;
            this.txtGeneric.Location = new Point(41, 0);
            this.txtGeneric.MaximumValue = new decimal(new int[] {
                                                 -1,
                                                 -1,
                                                 -1,
                                                 0
                                             });
            this.txtGeneric.MinimumSize = new Size(40, 0);
            this.txtGeneric.MinimumValue = new decimal(new int[] {
                                                  -1,
                                                  -1,
                                                  -1,
                                                  System.Int32.MinValue
                                              });
            this.txtGeneric.Name = "txtGeneric";
            this.txtGeneric.Size = new Size(108, 23);
            this.txtGeneric.TabIndex = 3;
            this.txtGeneric.TextColor = Color.Empty;
            this.txtGeneric.Value = new decimal(new int[] {
                                       0,
                                       0,
                                       0,
                                       0
                                   });
            this.txtGeneric.ValidationError += TxtGeneric_ValidationError;
            this.txtGeneric.ValueChanged += TxtGeneric_ValueChanged;
            this.txtGeneric.TextChanged += TxtGeneric_TextChanged;
            this.txtGeneric.Enter += TxtGeneric_Enter;
            this.txtGeneric.GotFocus += TxtGeneric_GotFocus;
            this.txtGeneric.KeyDown += TxtGeneric_KeyDown;
            this.txtGeneric.KeyPress += TxtGeneric_KeyPress;
            this.txtGeneric.KeyUp += TxtGeneric_KeyUp;
            this.txtGeneric.Leave += TxtGeneric_Leave;
            this.txtGeneric.LostFocus += TxtGeneric_LostFocus;
            this.txtGeneric.Resize += TxtGeneric_Resize;
            this.txtGeneric.Validating += TxtGeneric_Validating;
            this.txtGeneric.Validated += TxtGeneric_Validated;
            // 
            // LabeledDecimalTextBox
            // 
            AutoScaleMode = AutoScaleMode.Inherit;
            Controls.Add(this.txtGeneric);
            Controls.Add(this.lblTitre);
            Font = new Font("Arial", 8.25f);
            this.Margin = new Padding(0);
            Name = "LabeledDecimalTextBox";
            Size = new Size(149, 23);
            ((System.ComponentModel.ISupportInitialize)txtGeneric).EndInit();
            ((System.ComponentModel.ISupportInitialize)this).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        private ComponentFactory.Krypton.Toolkit.KryptonLabel lblTitre;
        private DecimalTextBox txtGeneric;
    }
}
