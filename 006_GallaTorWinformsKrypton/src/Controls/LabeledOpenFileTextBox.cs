/*
 * Pairs an optional caption label with a Krypton text box that holds a file path, plus a button
 * inside the box that opens an OpenFileDialog. The path lives only in the text box's Text:
 * NomFichier reads and writes it raw, Fichier turns it into a FileInfo or null, and FichierIsValid
 * checks that the file exists. FileChanged is raised only when the dialog closes with OK, not when
 * the path is typed or cleared. The label is docked left, the box fills the rest, and the
 * control's height stays locked to the box.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using GallaTor.Winforms.Krypton.Controls.Design;
using System.IO;

namespace GallaTor.Winforms.Krypton.Controls
{
    [Designer(typeof(LabeledOpenFileTextBoxDesigner))]
    [DefaultEvent("FileChanged")]
    public sealed partial class LabeledOpenFileTextBox : KryptonUserControl
    {
        public LabeledOpenFileTextBox() : base()
        {
            // Cet appel est requis par le Concepteur Windows Form.
            InitializeComponent();
            _showLabel = true;
            // Assigns the Enabled property marked Obsolete, which only forwards to base.Enabled.
            Enabled = true;
            txtGeneric.StateCommon.Content.Padding = KryptonUserControl.ContentPadding;
            // The height is copied once before any resize, so the control starts at the box's
            // height instead of the 20 set in InitializeComponent.
            this.Height = this.txtGeneric.Height;
            MajControl();
        }

        #region FileChanged (EventHandler)

        public event System.EventHandler FileChanged;

        void OnFileChanged(System.EventArgs e)
        {
            if (FileChanged != null)
                FileChanged(this, e);
        }

        #endregion

        public new void Focus()
        {
            txtGeneric.Focus();
        }

        protected override void OnResize(System.EventArgs e)
        {
            base.OnResize(e);
            // Height tracks the box. While the label shows, width is at least label plus box,
            // otherwise the box alone: with a 39-wide label and a 138-wide box, the floor is 177.
            // Unlike the decimal control, this OnResize does not rerun MajControl.
            if (base.Height != this.txtGeneric.Height)
            {
                base.Height = this.txtGeneric.Height;
            }
            if (_showLabel == true)
            {
                if (base.Width < this.lblTitre.Width + this.txtGeneric.Width)
                {
                    base.Width = lblTitre.Width + txtGeneric.Width;
                }
            }
            else if (Width < txtGeneric.Width)
            {
                Width = txtGeneric.Width;
            }
        }

        /// <summary>
        /// Only forwards to base.Enabled, which covers the whole control; TextEnabled acts on the
        /// text box alone.
        /// </summary>
        [Obsolete("Utiliser TextEnabled à la place de Enabled.")]
        public new bool Enabled
        {
            get { return base.Enabled; }
            set { base.Enabled = value; }
        }

        [Browsable(true), Category("Apparence"), DefaultValue(false), Bindable(true)]
        public bool ReadOnly
        {
            get { return txtGeneric.ReadOnly; }
            set { txtGeneric.ReadOnly = value; }
        }

        [Browsable(true), Category("Apparence"), DefaultValue(true), Bindable(true)]
        public bool TextEnabled
        {
            get { return this.txtGeneric.Enabled; }
            set
            {
                this.txtGeneric.Enabled = value; MajControl();
            }
        }

        private bool _showLabel;

        [Browsable(true), Category("Apparence"), DefaultValue(true), Bindable(true)]
        public bool ShowLabel
        {
            get { return this._showLabel; }
            set
            {
                this._showLabel = value;
                MajControl();
                // OnResize is called by hand because showing or hiding the label changes the
                // minimum width without raising a resize.
                OnResize(System.EventArgs.Empty);
            }
        }

        [Browsable(true), Category("Apparence"), DefaultValue("Label"), Bindable(true)]
        public string LabelText
        {
            get { return this.lblTitre.Text; }
            set
            {
                this.lblTitre.Text = value;
                MajControl();
                // A new caption can change the label's width, so the width floor is recomputed.
                OnResize(System.EventArgs.Empty);
            }
        }

        [Browsable(true), Category("Fichier"), Bindable(true), DefaultValue("")]
        public string NomFichier
        {
            // Nothing is checked here; an invalid or missing path shows up only through Fichier
            // and FichierIsValid.
            get { return this.txtGeneric.Text; }
            set { this.txtGeneric.Text = value; }
        }

        [Browsable(true), Category("Fichier"), Bindable(false)]
        public FileInfo Fichier
        {
            get
            {
                // An empty or null path, or text that is no valid path (such as one holding '|'),
                // gives null instead of a FileInfo, so callers must check for null before reading
                // properties.
                if (!string.IsNullOrEmpty(NomFichier))
                {
                    try
                    {
                        return new FileInfo(NomFichier);
                    }
                    catch (Exception ex) when (ex is ArgumentException || ex is NotSupportedException)
                    {
                        return null;
                    }
                }

                return null;
            }
        }

        [Browsable(true), Category("Fichier"), Bindable(false)]
        public bool FichierIsValid
        {
            // Fichier is evaluated twice, and each time it builds a new FileInfo from the current
            // text. Exists is false for a missing file and also for a path that names a directory.
            get { return Fichier != null && Fichier.Exists; }
        }

        [Browsable(true), Category("Fichier"), Bindable(true), DefaultValue("")]
        public string InitialDirectory
        {
            // The dialog reads this on the next button click; ClearValue can also replace it.
            get { return this.dialOpenFile.InitialDirectory; }
            set { this.dialOpenFile.InitialDirectory = value; }
        }

        [Browsable(true), Category("Fichier"), Bindable(true), DefaultValue("")]
        public string Filter
        {
            // The string is handed unchanged to OpenFileDialog.Filter, so that property's format
            // rules apply.
            get { return this.dialOpenFile.Filter; }
            set { this.dialOpenFile.Filter = value; }
        }

        /// <summary>
        /// Procedure d'update de l'apparence du control en fonction du parametre showLabel.
        /// </summary>
        private void MajControl()
        {
            // The text box is docked Fill either way. Hiding the label also undocks it, so the box
            // takes the full width.
            if ((_showLabel == true))
            {
                this.lblTitre.Dock = DockStyle.Left;
                this.lblTitre.Visible = true;
                this.txtGeneric.Dock = DockStyle.Fill;
            }
            else
            {
                this.lblTitre.Dock = DockStyle.None;
                this.lblTitre.Visible = false;
                this.txtGeneric.Dock = DockStyle.Fill;
            }
        }

        public void SelectAll()
        {
            txtGeneric.SelectAll();
        }

        public void Select(int startIndex, int length)
        {
            txtGeneric.Select(startIndex, length);
        }

        public new void Select()
        {
            txtGeneric.Select();
        }

        public void ClearValue()
        {
            // Clears the path and keeps the dialog's current InitialDirectory.
            ClearValue(null);
        }

        public void ClearValue(DirectoryInfo nextRootDir)
        {
            // Setting Text raises TextChanged through TxtGeneric_TextChanged, but not FileChanged.
            this.txtGeneric.Text = string.Empty;

            if (nextRootDir != null)
            {
                this.dialOpenFile.InitialDirectory = nextRootDir.FullName;
            }
        }

        private void BtnChooseFile_Click(object sender, System.EventArgs e)
        {
            DialogResult dialogResult;

            var dialog = this.dialOpenFile;
            // The current text seeds the dialog so it opens on that file. On Cancel the text stays
            // as it was and no event is raised.
            dialog.FileName = this.txtGeneric.Text;
            dialogResult = dialog.ShowDialog();
            if (dialogResult == DialogResult.OK)
            {
                this.txtGeneric.Text = dialog.FileName;
                OnFileChanged(System.EventArgs.Empty);
            }
        }

        /// <summary>
        /// These handlers re-raise each text box event through this control's own On method, so
        /// subscribers see it with this control as sender.
        /// </summary>
        private void TxtGeneric_KeyDown(object sender, KeyEventArgs e)
        {
            OnKeyDown(e);
        }

        private void TxtGeneric_KeyPress(object sender, KeyPressEventArgs e)
        {
            OnKeyPress(e);
        }

        private void TxtGeneric_KeyUp(object sender, KeyEventArgs e)
        {
            OnKeyUp(e);
        }

        private void TxtGeneric_Leave(object sender, System.EventArgs e)
        {
            (this).OnLeave(e);
        }

        private void TxtGeneric_LostFocus(object sender, System.EventArgs e)
        {
            (this).OnLostFocus(e);
        }

        private void TxtGeneric_Enter(object sender, System.EventArgs e)
        {
            (this).OnEnter(e);
        }

        private void TxtGeneric_GotFocus(object sender, System.EventArgs e)
        {
            (this).OnGotFocus(e);
        }

        private void TxtGeneric_Resize(object sender, System.EventArgs e)
        {
            // A resize of the text box reruns OnResize so the control's height keeps matching the
            // box.
            OnResize(e);
        }

        private void TxtGeneric_TextChanged(object sender, System.EventArgs e)
        {
            (this).OnTextChanged(e);
        }

        private void TxtGeneric_Validated(object sender, System.EventArgs e)
        {
            (this).OnValidated(e);
        }

        /// <summary>
        /// The same CancelEventArgs object goes to this control's Validating handlers, so setting
        /// Cancel there also cancels the text box's validation.
        /// </summary>
        private void TxtGeneric_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            (this).OnValidating(e);
        }
    }
}
