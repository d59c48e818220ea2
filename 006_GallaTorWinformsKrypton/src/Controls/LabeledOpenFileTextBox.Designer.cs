using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;

namespace GallaTor.Winforms.Krypton.Controls
{
    partial class LabeledOpenFileTextBox
    {

        //UserControl remplace la méthode Dispose pour nettoyer la liste des composants.

        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();

            base.Dispose(disposing);
        }


        //Requis par le Concepteur de formulaires Windows

        private System.ComponentModel.IContainer components;

        //REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        //Elle peut être modifiée en utilisant le Concepteur Windows Form.  
        //Ne la modifiez pas en utilisant l'éditeur de code.

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            lblTitre = new ComponentFactory.Krypton.Toolkit.KryptonLabel();
            txtGeneric = new ComponentFactory.Krypton.Toolkit.KryptonTextBox();
            btnChooseFile = new ComponentFactory.Krypton.Toolkit.ButtonSpecAny();
            dialOpenFile = new global::System.Windows.Forms.OpenFileDialog();
            ((System.ComponentModel.ISupportInitialize)this).BeginInit();
            SuspendLayout();
            // 
            // lblTitre
            // 
            this.lblTitre.Dock = global::System.Windows.Forms.DockStyle.Left;
            this.lblTitre.Location = new global::System.Drawing.Point(0, 0);
            this.lblTitre.Name = "lblTitre";
            this.lblTitre.Size = new global::System.Drawing.Size(39, 20);
            this.lblTitre.StateCommon.Padding = new global::System.Windows.Forms.Padding(-1, 3, -1, -1);
            this.lblTitre.StateCommon.ShortText.ImageStyle = global::ComponentFactory.Krypton.Toolkit.PaletteImageStyle.Stretch;
            this.lblTitre.StateCommon.ShortText.TextV = global::ComponentFactory.Krypton.Toolkit.PaletteRelativeAlign.Near;
            this.lblTitre.StateCommon.ShortText.Trim = global::ComponentFactory.Krypton.Toolkit.PaletteTextTrim.Inherit;
            this.lblTitre.TabIndex = 2;
            this.lblTitre.TabStop = false;
            // 
            // txtGeneric
            // 
            this.txtGeneric.ButtonSpecs.AddRange(new global::ComponentFactory.Krypton.Toolkit.ButtonSpecAny[] { this.btnChooseFile });
            this.txtGeneric.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.txtGeneric.Location = new global::System.Drawing.Point(39, 0);
            this.txtGeneric.MinimumSize = new global::System.Drawing.Size(40, 0);
            this.txtGeneric.Name = "txtGeneric";
            this.txtGeneric.Size = new global::System.Drawing.Size(138, 23);
            this.txtGeneric.TabIndex = 3;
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
            // btnChooseFile
            // 
            this.btnChooseFile.Style = global::ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.Inherit;
            this.btnChooseFile.ToolTipStyle = global::ComponentFactory.Krypton.Toolkit.LabelStyle.ToolTip;
            this.btnChooseFile.Type = global::ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.Context;
            this.btnChooseFile.UniqueName = "A424469C0B194EA642B31E72725C6487";
            this.btnChooseFile.Click += BtnChooseFile_Click;
            // 
            // dialOpenFile
            // 
            this.dialOpenFile.FileName = "OpenFileDialog1";
            // 
            // LabeledOpenFileTextBox
            // 
            AutoScaleMode = global::System.Windows.Forms.AutoScaleMode.Inherit;
            Controls.Add(this.txtGeneric);
            Controls.Add(this.lblTitre);
            Font = new global::System.Drawing.Font("Arial", 8.25f);
            Name = "LabeledOpenFileTextBox";
            Size = new global::System.Drawing.Size(177, 20);
            ((System.ComponentModel.ISupportInitialize)this).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        private ComponentFactory.Krypton.Toolkit.KryptonLabel lblTitre;
        private ComponentFactory.Krypton.Toolkit.KryptonTextBox txtGeneric;
        private ComponentFactory.Krypton.Toolkit.ButtonSpecAny btnChooseFile;
        private global::System.Windows.Forms.OpenFileDialog dialOpenFile;
    }

}
