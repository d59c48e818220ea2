/*
 * Lets the user pick one of the installed printers and reports the choice through NewPrinter, with
 * OldPrinter holding the default printer and CancelPrint telling whether printing should go on.
 * Form_Load fills the combo box or, when no printer is installed, shows an error and closes as
 * cancelled.
 */
using System;
using System.Drawing.Printing;
using System.Windows.Forms;
using GallaTor.UI.Core;

namespace GallaTor.Winforms.Krypton.Forms {
    public sealed partial class ChoosePrinterDialog : SimpleBaseForm, IUserChoosePrinter {
        #region Constructors
        public ChoosePrinterDialog() {
            InitializeComponent();
        }
        #endregion
        #region IUserChoosePrinter Membres
        #region Private Methods

        private void Form_Load(object sender, EventArgs e) {
            if (PrinterSettings.InstalledPrinters.Count == 0) {
                UserMessage.MessageCritical(WelveLor_Forms.ChoosePrinterDialog_Form_Load_NoPrinter_Title,
                    WelveLor_Forms.ChoosePrinterDialog_Form_Load_NoPrinter_Message);
                CancelPrint = true;
                Close();
                return;
            }



            // A new PrinterSettings names the default printer, so both properties start there and
            // NewPrinter stays the default if Annuler is pressed.
            var p = new PrinterSettings();
            OldPrinter = p.PrinterName;
            NewPrinter = p.PrinterName;

            for (int i = 0; i <= PrinterSettings.InstalledPrinters.Count - 1; i++) {
                cmbPrinter.Items.Add(PrinterSettings.InstalledPrinters[i]);
            }
            // Preselects the default printer in the drop-down list.
            cmbPrinter.Text = p.PrinterName;

        }

        private void Btn_OK_Click(object sender, EventArgs e) {
            NewPrinter = cmbPrinter.Text;
            CancelPrint = false;
            Close();
        }


        private void Btn_Annuler_Click(object sender, EventArgs e) {
            CancelPrint = true;
            Close();
        }


        public bool CancelPrint {
            get;
            private set;
        }

        public string NewPrinter {
            get;
            private set;
        }

        public string OldPrinter {
            get;
            private set;
        }



        #endregion
        #endregion
    }
}
