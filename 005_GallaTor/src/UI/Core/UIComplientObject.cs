/*
 * Abstract source of requests that a parent UI acts on: cursor, status bar, progress bar, option
 * and printer choice, and print preview. Each protected Parent* helper builds its event arguments,
 * or uses EventArgs.Empty, and calls a virtual On* method. That method raises the matching public
 * event only when someone has subscribed. Derived classes call the helpers, and the parent
 * subscribes and does the actual UI work. Overriding an On* method lets a subclass intercept or
 * suppress a request before it reaches subscribers.
 */
namespace GallaTor.UI.Core
{
    using System;

    /// <summary>
    /// Objet permettant de gérer des événements consommables via des interfaces
    /// localement définies et dont les signataires ne nécessitent pas une
    /// référence de projet sur les assemblys fournissant les fonctionnalités.
    /// L'usage de cet objet de "comptabilité" des événements specifiques à l'application
    /// permet une gestion et une transmission centralisée des evénements et donc unifiée au
    /// sein de l'application.
    /// Cette approche est fondamentale pour la gestion et la mise en oeuvre des SplashScreen, ProgressBar
    /// messages informatifs au niveau des StatusBars applicatives etc...
    /// </summary>
    public abstract class UIComplientObject : IUserInterfaceComplientEvents
    {


        /// <summary>
        /// The constructor sets no state, because the class holds nothing but its event fields.
        /// </summary>
        protected UIComplientObject()
        {
        }

        public event EventHandler ParentRequireCursorSetHourglass;
        protected virtual void OnParentRequireCursorSetHourglass(EventArgs e)
        {
            // With no subscriber, the null-conditional invoke drops the request silently: the
            // cursor does not change and no error is raised. Every On* method below behaves the
            // same way.
            ParentRequireCursorSetHourglass?.Invoke(this, e);
        }


        public event EventHandler ParentRequireCursorSetDefaut;
        protected virtual void OnParentRequireCursorSetDefaut(EventArgs e)
        {
            ParentRequireCursorSetDefaut?.Invoke(this, e);
        }


        public event EventHandler ParentRequireCompteElements;
        protected virtual void OnParentRequireCompteElements(EventArgs e)
        {
            ParentRequireCompteElements?.Invoke(this, e);
        }


        public event EventHandler ParentRequireResetAllStatusInfo;
        protected virtual void OnParentRequireResetAllStatusInfo(EventArgs e)
        {
            ParentRequireResetAllStatusInfo?.Invoke(this, e);
        }


        /// <summary>
        /// The arguments carry an icon index and a message, and both ParentStatusSetInfo overloads
        /// build them.
        /// </summary>
        public event EventHandler<StatusSetInfoEventArgs> ParentRequireStatusSetInfo;
        protected virtual void OnParentRequireStatusSetInfo(StatusSetInfoEventArgs e)
        {
            ParentRequireStatusSetInfo?.Invoke(this, e);
        }


        public event EventHandler ParentRequireStatusClearInfo;
        protected virtual void OnParentRequireStatusClearInfo(EventArgs e)
        {
            ParentRequireStatusClearInfo?.Invoke(this, e);
        }


        /// <summary>
        /// The maximum arrives through ParentProgressBarInitialize and each position through
        /// ParentProgressBarSetValue. This class does not check that a value stays within the
        /// maximum.
        /// </summary>
        public event EventHandler<ProgressBarInitializeEventArgs> ParentRequireProgressBarInitialize;
        protected virtual void OnParentRequireProgressBarInitialize(ProgressBarInitializeEventArgs e)
        {
            ParentRequireProgressBarInitialize?.Invoke(this, e);
        }


        public event EventHandler<ProgressBarSetValueEventArgs> ParentRequireProgressBarSetValue;
        protected virtual void OnParentRequireProgressBarSetValue(ProgressBarSetValueEventArgs e)
        {
            ParentRequireProgressBarSetValue?.Invoke(this, e);
        }


        public event EventHandler ParentRequireProgressBarReset;
        protected virtual void OnParentRequireProgressBarReset(EventArgs e)
        {
            ParentRequireProgressBarReset?.Invoke(this, e);
        }


        /// <summary>
        /// This request and the two below take an arguments object from the caller instead of
        /// building one, so handlers can hand results back through it.
        /// </summary>
        public event EventHandler<ChooseOptionsEventArgs> ParentRequireChooseOptionsUI;
        protected virtual void OnParentRequireChooseOptionsUI(ChooseOptionsEventArgs e)
        {
            ParentRequireChooseOptionsUI?.Invoke(this, e);
        }


        public event EventHandler<ChoosePrinterEventArgs> ParentRequireChoosePrinterUI;
        protected virtual void OnParentRequireChoosePrinterUI(ChoosePrinterEventArgs e)
        {
            ParentRequireChoosePrinterUI?.Invoke(this, e);
        }


        /// <summary>
        /// After ParentGdiPrintPreviewUI returns, the caller can read Handled on its own
        /// GdiPrintPreviewEventArgs instance. With no subscriber, it stays false.
        /// </summary>
        public event EventHandler<GdiPrintPreviewEventArgs> ParentRequireGdiPrintPreviewUI;
        protected virtual void OnParentRequireGdiPrintPreviewUI(GdiPrintPreviewEventArgs e)
        {
            ParentRequireGdiPrintPreviewUI?.Invoke(this, e);
        }



        /// <summary>
        /// The helpers are not virtual. Custom behaviour belongs in the On* methods they call.
        /// </summary>
        protected void ParentCompteElements()
        {
            OnParentRequireCompteElements(EventArgs.Empty);
        }

        protected void ParentCursorSetDefaut()
        {
            OnParentRequireCursorSetDefaut(EventArgs.Empty);
        }


        protected void ParentCursorSetHourglass()
        {
            OnParentRequireCursorSetHourglass(EventArgs.Empty);
        }


        /// <summary>
        /// For example, ParentProgressBarInitialize(100) raises ParentRequireProgressBarInitialize
        /// with arguments built from 100.
        /// </summary>
        protected void ParentProgressBarInitialize(Int32 iMaximum)
        {
            OnParentRequireProgressBarInitialize(new ProgressBarInitializeEventArgs(iMaximum));
        }


        protected void ParentProgressBarReset()
        {
            OnParentRequireProgressBarReset(EventArgs.Empty);
        }


        protected void ParentProgressBarSetValue(Int32 iValeur)
        {
            OnParentRequireProgressBarSetValue(new ProgressBarSetValueEventArgs(iValeur));
        }


        protected void ParentResetAllStatusInfo()
        {
            OnParentRequireResetAllStatusInfo(EventArgs.Empty);
        }

        protected void ParentStatusClearInfo()
        {
            OnParentRequireStatusClearInfo(EventArgs.Empty);
        }


        /// <summary>
        /// The two-argument form leaves the DoEvents choice to the constructor of
        /// StatusSetInfoEventArgs. The overload at 638 passes it explicitly.
        /// </summary>
        protected void ParentStatusSetInfo(Int32 iconIndex, String sMessage)
        {
            OnParentRequireStatusSetInfo(new StatusSetInfoEventArgs(iconIndex, sMessage));
        }


        protected void ParentStatusSetInfo(Int32 iconIndex, String sMessage, Boolean bDoEvents)
        {
            OnParentRequireStatusSetInfo(new StatusSetInfoEventArgs(iconIndex, sMessage, bDoEvents));
        }

        protected void ParentChoosePrinterUI(ChoosePrinterEventArgs e)
        {
            OnParentRequireChoosePrinterUI(e);
        }

        protected void ParentChooseOptionsUI(ChooseOptionsEventArgs e)
        {
            OnParentRequireChooseOptionsUI(e);
        }


        /// <summary>
        /// The caller's GdiPrintPreviewEventArgs object is passed through as is, so any Handled
        /// value a subscriber sets can be seen by the caller.
        /// </summary>
        protected void ParentGdiPrintPreviewUI(GdiPrintPreviewEventArgs e)
        {
            OnParentRequireGdiPrintPreviewUI(e);
        }


    }
}
