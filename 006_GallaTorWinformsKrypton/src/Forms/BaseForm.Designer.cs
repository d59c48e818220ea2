namespace GallaTor.Winforms.Krypton.Forms
{
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing;
    using System.Windows.Forms;
    using ComponentFactory.Krypton.Toolkit;

    public partial class BaseForm
    {
        #region Code généré par le Concepteur Windows Form

        /// <summary>
        /// Méthode requise pour la prise en charge du concepteur - ne modifiez pas
        /// le contenu de cette méthode avec l'éditeur de code.
        /// </summary>
        [DebuggerStepThrough]
        void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(BaseForm));
            statusBar = new StatusStrip();
            StatusInfo = new ToolStripStatusLabel();
            StatusPrgBar = new ToolStripProgressBar();
            StatusFormName = new ToolStripStatusLabel();
            LblTxtBanniere = new Label();
            LblTitBanniere = new Label();
            ImgBanniere = new PictureBox();
            PanBanniere = new Panel();
            kryptonBorderBottom = new KryptonBorderEdge();
            statusBar.SuspendLayout();
            ((ISupportInitialize)ImgBanniere).BeginInit();
            PanBanniere.SuspendLayout();
            SuspendLayout();

            // 
            // statusBar
            // 
            statusBar.Font = new Font("Segoe UI", 8.25F);
            statusBar.GripStyle = ToolStripGripStyle.Visible;
            statusBar.Items.AddRange(new ToolStripItem[] { StatusInfo, StatusPrgBar, StatusFormName });
            statusBar.Location = new Point(0, 281);
            statusBar.Name = "statusBar";
            statusBar.Size = new Size(470, 23);
            statusBar.TabIndex = 0;
            statusBar.Text = "StatusStrip1";
            statusBar.Visible = false;

            // 
            // StatusInfo
            // 
            StatusInfo.ImageAlign = ContentAlignment.MiddleLeft;
            StatusInfo.Name = "StatusInfo";
            StatusInfo.Size = new Size(259, 18);
            StatusInfo.Spring = true;
            StatusInfo.Text = "Nb : 0  ";
            StatusInfo.TextAlign = ContentAlignment.MiddleLeft;

            // 
            // StatusPrgBar
            // 
            StatusPrgBar.Name = "StatusPrgBar";
            StatusPrgBar.Size = new Size(129, 17);
            StatusPrgBar.Visible = false;

            // 
            // StatusFormName
            // 
            StatusFormName.DisplayStyle = ToolStripItemDisplayStyle.Text;
            StatusFormName.Name = "StatusFormName";
            StatusFormName.Size = new Size(65, 18);
            StatusFormName.Text = "Form.Name";

            // 
            // LblTxtBanniere
            // 
            LblTxtBanniere.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
            LblTxtBanniere.Location = new Point(78, 27);
            LblTxtBanniere.Name = "LblTxtBanniere";
            LblTxtBanniere.Size = new Size(413, 47);
            LblTxtBanniere.TabIndex = 1;
            LblTxtBanniere.Text = "Tapez ici le texte de la bannière";

            // 
            // LblTitBanniere
            // 
            LblTitBanniere.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right));
            LblTitBanniere.Font = new Font("Arial", 9.75F, FontStyle.Bold);
            LblTitBanniere.Location = new Point(78, 3);
            LblTitBanniere.Name = "LblTitBanniere";
            LblTitBanniere.Size = new Size(413, 24);
            LblTitBanniere.TabIndex = 0;
            LblTitBanniere.Text = "Tapez ici le titre de la bannière";
            LblTitBanniere.TextAlign = ContentAlignment.MiddleLeft;

            // 
            // ImgBanniere
            // 
            ImgBanniere.Image = (Image)resources.GetObject("ImgBanniere.Image");
            ImgBanniere.Location = new Point(0, 0);
            ImgBanniere.Name = "ImgBanniere";
            ImgBanniere.Size = new Size(78, 78);
            ImgBanniere.SizeMode = PictureBoxSizeMode.StretchImage;
            ImgBanniere.TabIndex = 2;
            ImgBanniere.TabStop = false;

            // 
            // PanBanniere
            // 
            PanBanniere.BackColor = Color.White;
            PanBanniere.Controls.Add(kryptonBorderBottom);
            PanBanniere.Controls.Add(LblTxtBanniere);
            PanBanniere.Controls.Add(LblTitBanniere);
            PanBanniere.Controls.Add(ImgBanniere);
            PanBanniere.Dock = DockStyle.Top;
            PanBanniere.Location = new Point(0, 0);
            PanBanniere.Name = "PanBanniere";
            PanBanniere.Size = new Size(498, 80);
            PanBanniere.TabIndex = 1;
            PanBanniere.Visible = false;
            kryptonBorderBottom.Dock = DockStyle.Bottom;
            kryptonBorderBottom.Location = new Point(0, 79);
            kryptonBorderBottom.Name = "kryptonBorderBottom";
            kryptonBorderBottom.Size = new Size(498, 1);
            kryptonBorderBottom.Text = "KryptonBorderEdge1";

            // 
            // BaseForm
            // 
            AutoScaleMode = AutoScaleMode.Inherit;
            ClientSize = new Size(498, 320);
            Controls.Add(PanBanniere);
            Controls.Add(statusBar);
            Font = new Font("Arial", 8.25F);
            Name = "BaseForm";
            Text = "Form1";
            statusBar.ResumeLayout(false);
            statusBar.PerformLayout();
            ((ISupportInitialize)ImgBanniere).EndInit();
            PanBanniere.ResumeLayout(false);
            PanBanniere.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Nettoyage des ressources utilisées.
        /// </summary>
        [DebuggerNonUserCode]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && (components != null))
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        #endregion

        // statusbar base
        ToolStripProgressBar StatusPrgBar;
        ToolStripStatusLabel StatusInfo;
        ToolStripStatusLabel StatusFormName;
        StatusStrip statusBar;

        // banniere de lavande
        Label LblTxtBanniere;
        Label LblTitBanniere;
        PictureBox ImgBanniere;
        Panel PanBanniere;
        KryptonBorderEdge kryptonBorderBottom;
        IContainer components;
    }
}
