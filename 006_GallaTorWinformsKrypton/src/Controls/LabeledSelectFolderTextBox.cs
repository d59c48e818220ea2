/*
 * A Krypton user control pairs a label with a text box whose context button opens a folder
 * browser, and it has the same layout, sizing and event forwarding as its save-file counterpart.
 * The text box holds the folder path as text. Repertoire parses that text into a DirectoryInfo,
 * and RepertoireIsValid adds an existence check. InitialFolder and RootFolder read and write the
 * dialog's start folder and root folder. FolderChanged is raised only after a folder is accepted
 * in the dialog; typing raises TextChanged alone.
 */
using System;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;

namespace GallaTor.Winforms.Krypton.Controls
{
    [System.ComponentModel.Designer(typeof(Design.LabeledSelectFolderTextBoxDesigner))]
    [System.ComponentModel.DefaultEvent("FolderChanged")]
    public sealed class LabeledSelectFolderTextBox : KryptonUserControl
    {
        #region "Fields"
        /// <summary>
        /// Read by MajControl and OnResize. ShowLabel calls both after changing it.
        /// </summary>
        bool _showLabel;
        #endregion

        public LabeledSelectFolderTextBox()
        {
            InitializeComponent();
            _showLabel = true;
            Enabled = true;
            txtGeneric.StateCommon.Content.Padding = ContentPadding;
            Height = txtGeneric.Height;
            // Matches the DefaultValue attribute on RootFolder, so the designer treats Desktop as
            // the unchanged default.
            dialOpenFolder.RootFolder = Environment.SpecialFolder.Desktop;
            MajControl();
        }

        #region "--- Events ---"

        /// <summary>
        /// Raised only from BtnChooseFolder_Click after OK. Setting NomRepertoire or typing a path
        /// does not raise it.
        /// </summary>
        public event EventHandler FolderChanged;

        void OnFolderChanged(EventArgs e)
        {
            // With no subscribers, nothing happens. Otherwise this control is passed as the
            // sender.
            if (FolderChanged != null)
                FolderChanged(this, e);
        }

        #endregion

        /// <summary>
        /// This hides Focus rather than overriding it, so it sends focus to the text box only when
        /// called through this type.
        /// </summary>
        public new void Focus()
        {
            txtGeneric.Focus();
        }

        /// <summary>
        /// Same rule as its counterpart: height follows the text box, and width never drops below
        /// label plus text box width, or text box width alone when the label is hidden.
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

        [Obsolete("Utiliser TextEnabled à la place de Enabled.")]
        public new bool Enabled
        {
            // Forwards to base.Enabled, which disables the whole control. TextEnabled affects only
            // the text box.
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
            // Affects only the inner text box.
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
                // Only the text box changes state. MajControl's layout depends only on _showLabel.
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
                // The label is redocked before OnResize re-applies the width floor for the new
                // layout.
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
                // The caption can change the label's width, so OnResize widens the control if
                // needed.
                lblTitre.Text = value;
                MajControl();
                OnResize(EventArgs.Empty);
            }
        }
        #endregion

        #region "--- Propriétés du Repertoire ---"

        /// <summary> 
        /// Obtient ou définit le nom du repertoire. 
        /// </summary>
        /// <returns>String représentant le nom du repertoire.</returns>
        [System.ComponentModel.Category("Répertoire"),
         System.ComponentModel.Bindable(true),
         System.ComponentModel.Browsable(true),
         System.ComponentModel.DefaultValue(""),
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)
        ]
        public string NomRepertoire
        {
            // Hidden from designer serialization, so a path typed at design time is not written
            // into the form's code. Setting it raises TextChanged but not FolderChanged.
            get { return txtGeneric.Text; }
            set { txtGeneric.Text = value; }
        }

        /// <summary>
        /// Obtient le repertoire sélectionné.
        /// </summary>
        [System.ComponentModel.Category("Répertoire"),
         System.ComponentModel.Browsable(true),
         System.ComponentModel.Bindable(false),
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)
        ]
        public System.IO.DirectoryInfo Repertoire
        {
            // Returns a new instance on every call, and null when the text is null, empty or no
            // valid path (such as one holding '|').
            get
            {
                // Each read parses the text again. Constructing a DirectoryInfo does not check the
                // disk. Exception types other than the two filtered ones propagate to the caller.
                if (!string.IsNullOrEmpty(NomRepertoire))
                {
                    try
                    {
                        return new System.IO.DirectoryInfo(NomRepertoire);
                    }
                    catch (Exception ex) when (ex is ArgumentException || ex is NotSupportedException)
                    {
                        return null;
                    }
                }
                else
                {
                    return null;
                }
            }
        }

        /// <summary>
        /// Obtient un Booleen indiqant si le Repertoire existe.
        /// </summary>
        [System.ComponentModel.Category("Répertoire"),
         System.ComponentModel.Browsable(true),
         System.ComponentModel.Bindable(false)
        ]
        public bool RepertoireIsValid
        {
            get
            {
                // Repertoire is read twice, so the text is parsed into two separate instances, and
                // Exists queries the file system on each read. The result is false for empty or
                // unparsable text as well as for a missing folder.
                return Repertoire != null && Repertoire.Exists;
            }
        }

        /// <summary>
        /// Obtient ou définit le répertoire par défaut.
        /// </summary>
        [System.ComponentModel.Category("Répertoire"),
         System.ComponentModel.Browsable(true),
         System.ComponentModel.Bindable(true),
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)
        ]        
        public System.IO.DirectoryInfo InitialFolder
        {
            get
            {
                // Directory.Exists is false for an empty path, so after InitialFolder is set to
                // null this falls back to RootFolder's path, such as the Desktop.
                if (!System.IO.Directory.Exists(dialOpenFolder.SelectedPath))
                {
                    return new System.IO.DirectoryInfo(Environment.GetFolderPath(RootFolder));
                }
                else
                {
                    return new System.IO.DirectoryInfo(dialOpenFolder.SelectedPath);
                }
            }
            set
            {
                // Null clears the start folder, and any other value is stored as its full path. A
                // value set here is replaced by the text box content on the next button click.
                if(value == null)
                {
                    dialOpenFolder.SelectedPath = string.Empty;
                }
                else
                {                    
                    dialOpenFolder.SelectedPath = value.FullName;
                }
            }
        }

        /// <summary>
        /// Obtient ou définit le répertoire racine.
        /// </summary>
        [System.ComponentModel.Category("Répertoire"),
         System.ComponentModel.Bindable(true),
         System.ComponentModel.Browsable(true),
         System.ComponentModel.DefaultValue(Environment.SpecialFolder.Desktop),
        ]
        public Environment.SpecialFolder RootFolder
        {
            // The dialog only browses within this folder's tree. InitialFolder also falls back to
            // this folder's path when no start folder exists.
            get { return dialOpenFolder.RootFolder; }
            set { dialOpenFolder.RootFolder = value; }
        }
        #endregion

        void MajControl()
        {
            // Both branches dock the text box Fill: it shares the width with a Left-docked label,
            // or takes all of it when the label is hidden.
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
            // Forwards the range unchanged to the inner text box.
            txtGeneric.Select(startIndex, length);
        }

        /// <summary> 
        /// Sélectionne tout le texte. 
        /// </summary> 
        public new void Select()
        {
            txtGeneric.Select();
        }

        void BtnChooseFolder_Click(object sender, EventArgs e)
        {
            // On synchronise le dossier sélectionne sur le nom du dossier selectionné
            dialOpenFolder.SelectedPath = txtGeneric.Text;
            // The text box content has just become the start folder, so an InitialFolder value set
            // earlier is not used from here.
            DialogResult rep = dialOpenFolder.ShowDialog();
            if (rep == System.Windows.Forms.DialogResult.OK)
            {
                // On synchronise le nom du dossier sélectionné sur le dossier selectionné
                txtGeneric.Text = dialOpenFolder.SelectedPath;
                // Raised after the text is written, so subscribers already read the new
                // NomRepertoire. The text assignment raised TextChanged first. Cancel raises
                // neither event.
                OnFolderChanged(EventArgs.Empty);
            }

        }

        void TxtGeneric_KeyDown(object sender, KeyEventArgs e)
        {
            // Each TxtGeneric_* handler passes the same args object on, so a Handled or Cancel
            // value set by a subscriber of this control reaches the text box.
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
            // Re-applies the outer size rules when the text box's size changes.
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
        
        private ButtonSpecAny btnChooseFolder;
        private KryptonLabel lblTitre;
        private KryptonTextBox txtGeneric;
        /// <summary>
        /// This is not a child control. It is used by the button handler and by the InitialFolder
        /// and RootFolder properties.
        /// </summary>
        private System.Windows.Forms.FolderBrowserDialog dialOpenFolder;

        //REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        //Elle peut être modifiée en utilisant le Concepteur Windows Form.  
        //Ne la modifiez pas en utilisant l'éditeur de code.
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            lblTitre = new KryptonLabel();
            txtGeneric = new KryptonTextBox();
            btnChooseFolder = new ButtonSpecAny();
            dialOpenFolder = new FolderBrowserDialog();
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
            txtGeneric.ButtonSpecs.AddRange(new ButtonSpecAny[] { btnChooseFolder });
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
            // btnChooseFolder
            // 
            btnChooseFolder.Style = PaletteButtonStyle.Inherit;
            btnChooseFolder.ToolTipStyle = LabelStyle.ToolTip;
            btnChooseFolder.Type = PaletteButtonSpecStyle.Context;
            btnChooseFolder.UniqueName = "A424469C0B194EA642B31E72725C6487";
            btnChooseFolder.Click += BtnChooseFolder_Click;
            // 
            // LabeledSelectFolderTextBox
            // 
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;            
            Controls.Add(txtGeneric);
            Controls.Add(lblTitre);
            Font = new System.Drawing.Font("Arial", 8.25F);
            Name = "LabeledSelectFolderTextBox";
            Size = new System.Drawing.Size(177, 20);
            ((System.ComponentModel.ISupportInitialize)this).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }
        #endregion
        #endregion
    }
}
