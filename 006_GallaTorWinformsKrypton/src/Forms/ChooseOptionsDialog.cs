/*
 * Shows a checked list of options built from an IUserCheckOptions, lets the user tick them one by
 * one or all/none through the MultiSelect control, and writes the ticks back into Elements only
 * when OK is pressed. Form_Load fills the list and records each element's row index, which
 * Btn_OK_Click relies on to read the states back. Every path that changes the ticks ends in
 * MajBouton, so OK stays disabled while nothing is ticked. Cancel tells the caller which button
 * closed the dialog.
 */
using System;
using System.Windows.Forms;
using GallaTor.UI.Core;

namespace GallaTor.Winforms.Krypton.Forms {
    public sealed partial class ChooseOptionsDialog : SimpleBaseForm, IUserCheckOptions {
        #region Constructors

        public ChooseOptionsDialog() {
            InitializeComponent();
        }

        public ChooseOptionsDialog(IUserCheckOptions initValue) : this() {
            if (initValue == null)
                throw new ArgumentNullException("initValue");

            Text = initValue.Titre;
            label1.Text = initValue.Message;
            Elements = initValue.Elements;
            // Starts as cancelled, so the caller sees Cancel true unless the OK handler runs.
            Cancel = true;
        }

        #endregion
        #region Properties

        public UserCheckElementCollection Elements { get; private set; }
            = new UserCheckElementCollection();
        public string Titre => Text;

        public string Message => label1.Text;

        public bool Cancel { get; private set; }

        #endregion

        #region Private Methods

        private void Form_Load(object sender, EventArgs e) {
            foreach (UserCheckElement element in Elements) {
                // Items.Add returns the new row's index; storing it lets the OK handler map each
                // row back to its element, e.g. the third element added gets index 2.
                element.IndexInList = cklOptions.Items.Add(element.Libelle);
                if (element.Checked)
                    cklOptions.SetItemCheckState(element.IndexInList, CheckState.Checked);
                else
                    cklOptions.SetItemCheckState(element.IndexInList, CheckState.Unchecked);
            }

            multiSelect1.LinkedElementsCount = Elements.Count;

            cklOptions.CheckOnClick = true;
            MajBouton();
        }

        private void Btn_Annuler_Click(object sender, EventArgs e) {
            Cancel = true;
            Close();
        }

        private void Btn_OK_Click(object sender, EventArgs e) {
            foreach (UserCheckElement element in Elements) {
                // Copies every row's state into its element; when Annuler closes the dialog this
                // loop never runs and the elements keep their initial Checked values.
                element.Checked = cklOptions.GetItemChecked(element.IndexInList);
            }

            Cancel = false;
            Close();
        }


        private void MultiSelect1_SelectAll(object sender, EventArgs e) {
            for (int i = 0; i <= cklOptions.Items.Count - 1; i++)
                cklOptions.SetItemCheckState(i, CheckState.Checked);
            MajBouton();
        }

        private void MultiSelect1_SelectNone(object sender, EventArgs e) {
            for (int i = 0; i <= cklOptions.Items.Count - 1; i++)
                cklOptions.SetItemCheckState(i, CheckState.Unchecked);
            MajBouton();
        }

        private void Ckl_Options_SelectedValueChanged(object sender, EventArgs e) {
            MajBouton();
        }


        private void MajBouton() {
            // OK is enabled only while at least one row is ticked; with three rows all unticked it
            // is disabled.
            btnOK.Enabled = cklOptions.CheckedItems.Count > 0;
        }



        #endregion
    }
}
