/*
 * Base form that turns system-menu commands into overridable hooks and gives subclasses a one-time
 * dispose step. WndProc calls OnWindowMinimize, OnWindowMaximise, OnWindowClose or OnWindowRestore
 * before passing the message on, so a hook runs before the window changes state and cannot stop
 * the change.
 */
using System;
using System.Windows.Forms;
using System.Security.Permissions;

namespace GallaTor.Winforms.Krypton.Forms {
    public class ExtendedKryptonForm : ComponentFactory.Krypton.Toolkit.KryptonForm {
        const int WM_SYSCOMMAND = 0x112;
        const int SC_MINIMIZE = 0xF020;
        const int SC_MAXIMIZE = 0xF030;
        const int SC_CLOSE    = 0xF060;
        const int SC_RESTORE  = 0xF120;

        private bool _disposed = false;
        protected override void Dispose(bool disposing) {
            // Guards against repeated Dispose calls so AdditionnalDispose and the base cleanup run
            // only once.
            if (_disposed)
                return;

            AdditionnalDispose(disposing);
            _disposed = true;
            base.Dispose(disposing);
        }

        [SecurityPermission(SecurityAction.LinkDemand, Flags = SecurityPermissionFlag.UnmanagedCode)]
        protected override void WndProc(ref Message m) {
            int wParam;

            switch (m.Msg) {
                case WM_SYSCOMMAND:
                    // Windows uses the low four bits of wParam internally, so they are masked off
                    // before comparing with the SC_ codes; a value of 0xF062 still matches
                    // SC_CLOSE (0xF060).
                    wParam = (int)m.WParam & 0xFFF0;
                    if (wParam == SC_MINIMIZE)
                        OnWindowMinimize();
                    if (wParam == SC_MAXIMIZE)
                        OnWindowMaximise();
                    if (wParam == SC_CLOSE)
                        OnWindowClose();
                    if (wParam == SC_RESTORE)
                        OnWindowRestore();
                    break;
            }
            // Every message is forwarded, whatever it is, so the default window handling is kept.
            base.WndProc(ref m);
        }

        protected virtual void OnWindowMinimize() { }

        protected virtual void OnWindowMaximise() { }

        protected virtual void OnWindowClose() { }

        protected virtual void OnWindowRestore() { }

        protected virtual void AdditionnalDispose(bool disposing) { }

        #region Code généré par le Concepteur Windows Form
    
        /// <summary>
        /// Méthode requise pour la prise en charge du concepteur - ne modifiez pas
        /// le contenu de cette méthode avec l'éditeur de code.
        /// </summary>
        private void InitializeComponent() {
            this.SuspendLayout();
            // 
            // ExtendedKryptonForm
            // 
            this.ClientSize = new System.Drawing.Size(364, 329);
            this.Name = "ExtendedKryptonForm";
            this.ResumeLayout(false);
        
        }
        #endregion

    }
}
