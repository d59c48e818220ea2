/*
 * A Krypton user control pairs a label with a text box that carries a context button, and the
 * button opens a save-file dialog whose chosen path is written back into the text box. The
 * control's height is held to the text box's height, and its width is kept at least as wide as the
 * visible parts. These rules are checked again whenever the text box resizes or the label changes.
 * Key, focus, text, resize and validation events from the inner text box are raised again as this
 * control's own events. MajControl lays out the label from _showLabel, so each change to that flag
 * is followed by MajControl and then OnResize.
 */
using System;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;

namespace GallaTor.Winforms.Krypton.Controls
{
    [System.ComponentModel.Designer(typeof(Design.LabeledSaveFileTextBoxDesigner))]
    [System.ComponentModel.DefaultEvent("TextChanged")]
    public sealed class LabeledSaveFileTextBox : KryptonUserControl
    {
        #region "Fields"
        /// <summary>
        /// Whether the label is docked and shown. Both MajControl and OnResize read it, so the
        /// ShowLabel setter calls them after storing a new value.
        /// </summary>
        bool _showLabel;
        #endregion

        public LabeledSaveFileTextBox()
        {
            // This must run first, because every following line uses the label, text box and
            // dialog it creates.
            InitializeComponent();
            _showLabel = true;
            Enabled = true;
            // Copies the user control's ContentPadding onto the inner text box's content padding.
            txtGeneric.StateCommon.Content.Padding = ContentPadding;
            // Starts from the same height rule that OnResize enforces later.
            Height = txtGeneric.Height;
            MajControl();
        }

        /// <summary>
        /// This hides Control.Focus rather than overriding it, so focus goes to the text box only
        /// when the call is made through this type.
        /// </summary>
        public new void Focus()
        {
            txtGeneric.Focus();
        }

        /// <summary>
        /// Height is always reset to the text box height. Width can grow but is never forced
        /// smaller; its floor is label plus text box width, or the text box alone when the label is
        /// hidden. Example: label 39 plus text box 138 gives a floor of 177, the designer's default
        /// width. Assignments happen only when a size is out of range, so the nested resize they
        /// raise passes the checks.
        /// </summary>
        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            if (Height != txtGeneric.Height)
                Height = txtGeneric.Height;
            if (_showLabel)
            {
                if (Width < (lblTitre.Width + txtGeneric.Width))
                    Width = lblTitre.Width + txtGeneric.Width;
            }
            else
            {
                if (Width < txtGeneric.Width)
                    Width = txtGeneric.Width;
            }
        }

        /// <summary>
        /// Still forwards to base.Enabled, which disables the whole control including the label.
        /// TextEnabled disables only the text box.
        /// </summary>
        [Obsolete("Utiliser TextEnabled à la place de Enabled.")]
        public new bool Enabled
        {
            get { return base.Enabled; }
            set { base.Enabled = value; }
        }

        #region "--- Propriétés publiques ---"

        [System.ComponentModel.Category("Apparence"),
         System.ComponentModel.DefaultValue(false),
         System.ComponentModel.Bindable(true),
         System.ComponentModel.Browsable(true)]
        public new bool ReadOnly
        {
            // Forwards straight to the inner text box.
            get { return txtGeneric.ReadOnly; }
            set { txtGeneric.ReadOnly = value; }
        }

        [System.ComponentModel.Category("Apparence"),
         System.ComponentModel.DefaultValue(true),
         System.ComponentModel.Bindable(true),
         System.ComponentModel.Browsable(true)]
        public bool TextEnabled
        {
            get { return txtGeneric.Enabled; }
            set
            {
                // Only the text box changes state; the label and the container stay enabled.
                // MajControl depends only on _showLabel.
                txtGeneric.Enabled = value;
                MajControl();
            }
        }

        [System.ComponentModel.Category("Apparence"),
         System.ComponentModel.DefaultValue(true),
         System.ComponentModel.Bindable(true),
         System.ComponentModel.Browsable(true)]
        public bool ShowLabel
        {
            get { return _showLabel; }
            set
            {
                // MajControl redocks the label first, so that OnResize measures the new layout
                // when it applies the width floor.
                _showLabel = value;
                MajControl();
                OnResize(EventArgs.Empty);
            }
        }

        [System.ComponentModel.Category("Apparence"),
         System.ComponentModel.DefaultValue("Label"),
         System.ComponentModel.Bindable(true),
         System.ComponentModel.Browsable(true)]
        public string LabelText
        {
            get { return lblTitre.Text; }
            set
            {
                // A new caption can change the label's width, so OnResize runs to widen the
                // control if label plus text box no longer fit.
                lblTitre.Text = value;
                MajControl();
                OnResize(EventArgs.Empty);
            }
        }

        #endregion

        #region "--- Propriétés du Fichier ---"

        /// <summary> 
        /// Obtient ou définit le nom du fichier. 
        /// </summary>
        /// <returns>String représentant le nom du fichier.</returns>
        [System.ComponentModel.Category("Fichier"),
         System.ComponentModel.Bindable(true),
         System.ComponentModel.Browsable(true),
         System.ComponentModel.DefaultValue("")]
        public string NomFichier
        {
            // This is the text box's own text. Setting it raises TextChanged through
            // TxtGeneric_TextChanged.
            get { return txtGeneric.Text; }
            set { txtGeneric.Text = value; }
        }

        /// <summary> 
        /// répertoire par défaut du fichier. 
        /// </summary> 
        [System.ComponentModel.Category("Fichier"),
         System.ComponentModel.Bindable(true),
         System.ComponentModel.Browsable(true),
         System.ComponentModel.DefaultValue("")]
        public string InitialDirectory
        {
            // Stored on the dialog and used the next time the button opens it.
            get { return dialSaveFile.InitialDirectory; }
            set { dialSaveFile.InitialDirectory = value; }
        }

        /// <summary> 
        /// Filtre du fichier ex: fichier texte (*.txt)|*.txt 
        /// </summary> 
        [System.ComponentModel.Category("Fichier"),
         System.ComponentModel.Bindable(true),
         System.ComponentModel.Browsable(true),
         System.ComponentModel.DefaultValue("")]
        public string Filter
        {
            // Assigned directly to SaveFileDialog.Filter, which throws ArgumentException for a
            // malformed filter string.
            get { return dialSaveFile.Filter; }
            set { dialSaveFile.Filter = value; }
        }

        #endregion

        /// <summary>
        /// Both branches dock the text box Fill. When the label is docked Left, the text box takes
        /// the remaining width; when the label is undocked and hidden, it takes the full width.
        /// </summary>
        void MajControl()
        {
            if (_showLabel)
            {
                lblTitre.Dock = DockStyle.Left;
                lblTitre.Visible = true;
                txtGeneric.Dock = DockStyle.Fill;
            }
            else
            {
                lblTitre.Dock = DockStyle.None;
                lblTitre.Visible = false;
                txtGeneric.Dock = DockStyle.Fill;
            }
        }

        /// <summary> 
        /// Sélectionne tout le contenu de la zone de texte. 
        /// </summary> 
        public new void SelectAll()
        {
            txtGeneric.SelectAll();
        }

        /// <summary> 
        /// Sélectionne une plage de caractère dans la zone de texte . 
        /// </summary> 
        /// <param name="startIndex">Position du premier caractère sélectionné</param>
        /// <param name="length">Nombre de caractère sélectionné</param>  
        public new void Select(int startIndex, int length)
        {
            // Forwards the range unchanged to the text box.
            txtGeneric.Select(startIndex, length);
        }

        /// <summary> 
        /// Sélectionne tout le texte. 
        /// </summary> 
        public new void Select()
        {
            txtGeneric.Select();
        }


        void BtnChooseFile_Click(object sender, EventArgs e)
        {
            // Seeds the dialog with the current text so it opens on the typed name. Only OK
            // replaces the text; Cancel leaves it unchanged. The control's TextChanged event is
            // the only notice that a file was picked.
            dialSaveFile.FileName = txtGeneric.Text;
            DialogResult rep = dialSaveFile.ShowDialog();
            if (rep == System.Windows.Forms.DialogResult.OK)
            {
                txtGeneric.Text = dialSaveFile.FileName;
            }

        }

        void TxtGeneric_KeyDown(object sender, KeyEventArgs e)
        {
            // Each TxtGeneric_* handler passes the same event args object on. A Handled or Cancel
            // value set by a subscriber on this control therefore reaches the text box's own
            // processing.
            OnKeyDown(e);
        }

        void TxtGeneric_KeyPress(object sender, KeyPressEventArgs e)
        {
            OnKeyPress(e);
        }

        void TxtGeneric_KeyUp(object sender, KeyEventArgs e)
        {
            OnKeyUp(e);
        }

        void TxtGeneric_Leave(object sender, EventArgs e)
        {
            OnLeave(e);
        }

        void TxtGeneric_LostFocus(object sender, EventArgs e)
        {
            OnLostFocus(e);
        }

        void TxtGeneric_Enter(object sender, EventArgs e)
        {
            OnEnter(e);
        }

        void TxtGeneric_GotFocus(object sender, EventArgs e)
        {
            OnGotFocus(e);
        }

        void TxtGeneric_Resize(object sender, EventArgs e)
        {
            // Runs the outer size rules whenever the text box changes size, for example when its
            // height follows a new font.
            OnResize(e);
        }

        void TxtGeneric_TextChanged(object sender, EventArgs e)
        {
            OnTextChanged(e);
        }
        void TxtGeneric_Validated(object sender, EventArgs e)
        {
            OnValidated(e);
        }
        void TxtGeneric_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            OnValidating(e);
        }

        #region "### Code par Windows Form Designer ###"
        #region " Code généré par le Concepteur Windows Form "

        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                {
                    if (components != null)
                    {
                        components.Dispose();
                    }
                }
            }
            // base.Dispose disposes the child controls held in Controls.
            base.Dispose(disposing);
        }

        //Variable requise par le Concepteur Windows Form.
        private System.ComponentModel.IContainer components;


        /// <summary>
        /// This is not a child control. Only the button handler and the InitialDirectory and Filter
        /// properties use it.
        /// </summary>
        private System.Windows.Forms.SaveFileDialog dialSaveFile;
        private ButtonSpecAny btnChooseFile;
        private KryptonLabel lblTitre;
        /// <summary>
        /// This is the source of the value and of every forwarded event.
        /// </summary>
        private KryptonTextBox txtGeneric;

        //REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        //Elle peut être modifiée en utilisant le Concepteur Windows Form.  
        //Ne la modifiez pas en utilisant l'éditeur de code.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            lblTitre = new KryptonLabel();
            txtGeneric = new KryptonTextBox();
            btnChooseFile = new ButtonSpecAny();
            dialSaveFile = new System.Windows.Forms.SaveFileDialog();
            ((System.ComponentModel.ISupportInitialize)this).BeginInit();
            SuspendLayout();
            // 
            // lblTitre
            // 
            lblTitre.Dock = DockStyle.Left;
            lblTitre.Location = new System.Drawing.Point(0, 0);
            lblTitre.Name = "lblTitre";
            lblTitre.Size = new System.Drawing.Size(39, 20);
            lblTitre.StateCommon.Padding = new System.Windows.Forms.Padding(-1, 3, -1, -1);
            lblTitre.StateCommon.ShortText.ImageStyle = PaletteImageStyle.Inherit;
            lblTitre.StateCommon.ShortText.TextV = PaletteRelativeAlign.Inherit;
            lblTitre.StateCommon.ShortText.Trim = PaletteTextTrim.Inherit;
            lblTitre.TabIndex = 2;
            lblTitre.TabStop = false;
            // 
            // txtGeneric
            // 
            txtGeneric.ButtonSpecs.AddRange(new ButtonSpecAny[] { btnChooseFile });
            txtGeneric.Dock = DockStyle.Fill;
            txtGeneric.Location = new System.Drawing.Point(39, 0);
            txtGeneric.MinimumSize = new System.Drawing.Size(40, 0);
            txtGeneric.Name = "txtGeneric";
            txtGeneric.Size = new System.Drawing.Size(138, 23);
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
            //
            // btnChooseFile
            // 
            btnChooseFile.Style = PaletteButtonStyle.Inherit;
            btnChooseFile.ToolTipStyle = LabelStyle.ToolTip;
            btnChooseFile.Type = PaletteButtonSpecStyle.Context;
            btnChooseFile.UniqueName = "A424469C0B194EA642B31E72725C6487";
            btnChooseFile.Click += BtnChooseFile_Click;
            // 
            // dialSaveFile
            // 
            dialSaveFile.CreatePrompt = true;
            // 
            // LabeledSaveFileTextBox
            // 
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            Controls.Add(txtGeneric);
            Controls.Add(lblTitre);
            Font = new System.Drawing.Font("Arial", 8.25F);
            Name = "LabeledSaveFileTextBox";
            Size = new System.Drawing.Size(177, 20);
            ((System.ComponentModel.ISupportInitialize)this).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }
        #endregion
        #endregion
    }
}
