/*
 * A UserControl base that gives derived controls four services. It works out design mode more
 * thoroughly than the inherited property. It tracks ISupportInitialize begin/end state. It reads
 * the current user from the thread principal for permission checks. It also relays user-interface
 * requests up to whatever parent subscribes. Requests can arrive in two ways. A child object
 * hooked up with ConnectBaseFormEvents raises UI* events, which go through the private Handle*
 * methods. Or a subclass calls one of the protected Parent* helpers. Both paths end in an
 * OnParentRequire* method that raises the public ParentRequire* event, with this control as the
 * sender. UIRefresh is the one exception: it stays inside the control through OnUIRefresh.
 */
#region using directives

using System;
using System.ComponentModel;
using System.Threading;
using System.Windows.Forms;

using GallaTor.Extensions;
using GallaTor.Objets.Security;
using GallaTor.UI.Core;

#endregion

namespace GallaTor.Winforms.Core
{
    /// <summary>
    /// Derived controls inherit the design-mode check, the init flags, the user and permission
    /// lookup and the parent-facing events together.
    /// </summary>
    public class BaseUserControl : UserControl, ISupportInitializeNotification, IUserInterfaceComplientEvents, IApplicationSecurity
    {
        /// <summary>
        /// Set only while the parent chain is being walked. If reading DesignMode during that walk
        /// leads back into this control, the nested read returns false instead of recursing again.
        /// </summary>
        private bool _resolvingDesignMode;

        /// <summary>
        /// A new control is neither initializing nor initialized, and only BeginInit and EndInit
        /// change these two flags afterwards.
        /// </summary>
        public BaseUserControl()
        {
            IsInitialized = false;
            Initializing = false;
        }

        /// <summary>
        /// Shows the resolved design-mode value in the property grid under Debugging, which the
        /// protected DesignMode alone cannot do.
        /// </summary>
        [Browsable(true), Category("Debugging"), Bindable(true)]
        public bool IsDesignMode => DesignMode;

        /// <summary>
        /// Hides the inherited DesignMode, and it is also what CurrentUser checks. It answers true
        /// in any of three cases: the base property is true, LicenseManager is not in Runtime usage
        /// mode (as while a designer builds the control), or any control up the parent chain
        /// reports design mode.
        /// </summary>
        protected new bool DesignMode
        {
            get
            {
                if (base.DesignMode)
                {
                    return true;
                }

                // For safety, ensure the design-mode status resolve did not hit some weird condition and crash;
                //  if it did, it is pretty much imposible to exit a crashed design session.
                return LicenseManager.UsageMode != LicenseUsageMode.Runtime || ResolveDesignModeSafely();

                // The walk runs only after the two cheaper checks have failed, because the || on
                // the return line short-circuits.
                bool ResolveDesignModeSafely()
                {
                    var result = false;
                    // This is a re-entrant read during a walk already in progress, so it answers
                    // false and stops there.
                    if (_resolvingDesignMode)
                    {
                        return result;
                    }

                    _resolvingDesignMode = true;
                    result = this.ResolveDesignMode();
                    _resolvingDesignMode = false;

                    return result;
                }
            }
        }
        #region Implementation of the ISupportInitializeNotification

        /// <summary>
        /// Raised by EndInit after the flags show the control as initialized.
        /// </summary>
        public event EventHandler Initialized;

        #region OnXXXX methods (inherited virtual)

        /// <summary>
        /// Raising goes through this method so a subclass can override it, and raising with no
        /// subscriber does nothing.
        /// </summary>
        protected virtual void OnInitialized(EventArgs e)
        {
            Initialized?.Invoke(this, e);
        }

        /// <summary>
        /// Overrides should call the base method so that Initializing and IsInitialized stay
        /// correct.
        /// </summary>
        protected virtual void OnBeginInit()
        {
            Initializing = true;
            IsInitialized = false;
        }

        protected virtual void OnEndInit()
        {
            Initializing = false;
            // After EndInit, Initializing is false and IsInitialized is true, until the next
            // BeginInit clears IsInitialized.
            IsInitialized = true;
        }

        #endregion

        public void BeginInit()
        {
            OnBeginInit();
        }

        public void EndInit()
        {
            // The flags are updated before the event is raised, so Initialized handlers already
            // see IsInitialized as true.
            OnEndInit();
            OnInitialized(EventArgs.Empty);
        }

        /// <summary>
        /// Has a private setter, so only the constructor and the OnBeginInit/OnEndInit pair can
        /// change it.
        /// </summary>
        public bool IsInitialized
        {
            get;
            private set;
        }

        public bool Initializing
        {
            get;
            private set;
        }

        #endregion Implementation of the ISupportInitializeNotification

        #region Implementation of the IUserInterfaceComplientEvents

        /// <summary>
        /// Every ParentRequire* event is meant for the hosting parent to subscribe to. Each is
        /// raised by its OnParentRequire* method and reached either through a relayed child event
        /// or a Parent* helper.
        /// </summary>
        [Category("Interaction avec le Parent"), Description("Evènement à lier au changement de curseur sur le Parent")]
        [Browsable(true)]
        public event EventHandler ParentRequireCursorSetHourglass;

        /// <summary>
        /// Raised through the null-conditional operator, so a control with no subscribed parent
        /// ignores the request. The same holds for each OnParentRequire* method below.
        /// </summary>
        protected virtual void OnParentRequireCursorSetHourglass(EventArgs e)
        {
            ParentRequireCursorSetHourglass?.Invoke(this, e);
        }

        [Category("Interaction avec le Parent"), Description("Evènement à lier au changement de curseur sur le Parent")]
        [Browsable(true)]
        public event EventHandler ParentRequireCursorSetDefaut;

        protected virtual void OnParentRequireCursorSetDefaut(EventArgs e)
        {
            ParentRequireCursorSetDefaut?.Invoke(this, e);
        }

        [Category("Interaction avec le Parent"), Description("Evènement à lier à la nécessité de compter les éléments sur le Parent")]
        [Browsable(true)]
        public event EventHandler ParentRequireCompteElements;

        protected virtual void OnParentRequireCompteElements(EventArgs e)
        {
            ParentRequireCompteElements?.Invoke(this, e);
        }

        [Category("Interaction avec le Parent"), Description("Evènement à lier à la nécessité de mettre à zéro la barre d'état sur le Parent")]
        [Browsable(true)]
        public event EventHandler ParentRequireResetAllStatusInfo;

        protected virtual void OnParentRequireResetAllStatusInfo(EventArgs e)
        {
            ParentRequireResetAllStatusInfo?.Invoke(this, e);
        }

        [Category("Interaction avec le Parent"), Description("Evènement à lier à la nécessité de mettre à jour la barre d'état sur le Parent")]
        [Browsable(true)]
        public event EventHandler<StatusSetInfoEventArgs> ParentRequireStatusSetInfo;

        /// <summary>
        /// The StatusSetInfoEventArgs object passes through unchanged, so a parent sees the same
        /// instance the child or helper built.
        /// </summary>
        protected virtual void OnParentRequireStatusSetInfo(StatusSetInfoEventArgs e)
        {
            ParentRequireStatusSetInfo?.Invoke(this, e);
        }

        [Category("Interaction avec le Parent"), Description("Evènement à lier à la nécessité d'effacer la barre d'état sur le Parent")]
        [Browsable(true)]
        public event EventHandler ParentRequireStatusClearInfo;

        protected virtual void OnParentRequireStatusClearInfo(EventArgs e)
        {
            ParentRequireStatusClearInfo?.Invoke(this, e);
        }

        [Category("Interaction avec le Parent"), Description("Evènement à lier à la nécessité d'initialiser la barre de progression dans la barre d'état du Parent")]
        [Browsable(true)]
        public event EventHandler<ProgressBarInitializeEventArgs> ParentRequireProgressBarInitialize;

        /// <summary>
        /// Carries the maximum supplied by the child object or by ParentProgressBarInitialize.
        /// </summary>
        protected virtual void OnParentRequireProgressBarInitialize(ProgressBarInitializeEventArgs e)
        {
            ParentRequireProgressBarInitialize?.Invoke(this, e);
        }

        [Category("Interaction avec le Parent"), Description("Evènement à lier à la nécessité de mettre à jour la barre de progression dans la barre d'état du Parent")]
        [Browsable(true)]
        public event EventHandler<ProgressBarSetValueEventArgs> ParentRequireProgressBarSetValue;

        protected virtual void OnParentRequireProgressBarSetValue(ProgressBarSetValueEventArgs e)
        {
            ParentRequireProgressBarSetValue?.Invoke(this, e);
        }

        [Category("Interaction avec le Parent"), Description("Evènement à lier à la nécessité de réinitialiser la barre de progression dans la barre d'état du Parent")]
        [Browsable(true)]
        public event EventHandler ParentRequireProgressBarReset;

        protected virtual void OnParentRequireProgressBarReset(EventArgs e)
        {
            ParentRequireProgressBarReset?.Invoke(this, e);
        }

        [Category("Interaction avec le Parent"), Description("Evènement à lier à la nécessité d'afficher la fenêtre de choix de l'imprimante")]
        [Browsable(true)]
        public event EventHandler<ChooseOptionsEventArgs> ParentRequireChooseOptionsUI;

        /// <summary>
        /// The same args instance reaches the parent. Anything the parent sets on it can be read
        /// back by whoever raised the request.
        /// </summary>
        protected virtual void OnParentRequireChooseOptionsUI(ChooseOptionsEventArgs e)
        {
            ParentRequireChooseOptionsUI?.Invoke(this, e);
        }

        [Category("Interaction avec le Parent"), Description("Evènement à lier à la nécessité d'afficher la fenêtre de choix d'éléments par l'utilisateur")]
        [Browsable(true)]
        public event EventHandler<ChoosePrinterEventArgs> ParentRequireChoosePrinterUI;

        protected virtual void OnParentRequireChoosePrinterUI(ChoosePrinterEventArgs e)
        {
            ParentRequireChoosePrinterUI?.Invoke(this, e);
        }

        [Category("Interaction avec le Parent"), Description("Evènement à lier à la nécessité d'afficher la fenêtre de prévisualisation d'un état")]
        [Browsable(true)]
        public event EventHandler<GdiPrintPreviewEventArgs> ParentRequireGdiPrintPreviewUI;

        protected virtual void OnParentRequireGdiPrintPreviewUI(GdiPrintPreviewEventArgs e)
        {
            ParentRequireGdiPrintPreviewUI?.Invoke(this, e);
        }

        #endregion

        #region Implementation of the IUserInterfaceEvents

        /// <summary>
        /// An empty hook: a refresh is never forwarded to the parent, and it reaches a subclass
        /// only if the subclass overrides this.
        /// </summary>
        protected virtual void OnUIRefresh(EventArgs e)
        {
        }

        #endregion

        #region Implementation of the IUserInterfaceEvents

        /// <summary>
        /// Lets a subclass start its own refresh by the same path a relayed UIRefresh takes.
        /// </summary>
        protected void RefreshUI()
        {
            OnUIRefresh(EventArgs.Empty);
        }

        #endregion

        #region Methodes Protégées

        /// <summary>
        /// Subscribes one handler to each of the thirteen UI* events of the object, tying that
        /// object to this control.
        /// </summary>
        protected void ConnectBaseFormEvents(IGdiUserInterfaceEvents uiObject)
        {
            if (uiObject == null)
            {
                throw new ArgumentNullException(nameof(uiObject));
            }

            // After this the object holds a reference to this control through the delegates, until
            // DisconnectBaseFormEvents is called with the same object.
            uiObject.UIRefresh += HandleUIRefresh;
            uiObject.UICompteElements += HandleCompteElements;
            uiObject.UICursorSetDefaut += HandleCursorSetDefaut;
            uiObject.UICursorSetHourglass += HandleCursorSetHourglass;
            uiObject.UIProgressBarInitialize += HandleProgressBarInitialize;
            uiObject.UIProgressBarReset += HandleProgressBarReset;
            uiObject.UIProgressBarSetValue += HandleProgressBarSetValue;
            uiObject.UIResetAllStatusInfo += HandleResetAllStatusInfo;
            uiObject.UIStatusClearInfo += HandleStatusClearInfo;
            uiObject.UIStatusSetInfo += HandleStatusSetInfo;
            uiObject.UIChooseOptionsUI += HandleChooseOptionsUI;
            uiObject.UIChoosePrinterUI += HandleChoosePrinterUI;
            uiObject.UIGdiPrintPreviewUI += HandleGdiPrintPreviewUI;
        }

        /// <summary>
        /// Removes exactly the thirteen handlers added by ConnectBaseFormEvents, and it throws on
        /// null just as that method does.
        /// </summary>
        protected void DisconnectBaseFormEvents(IGdiUserInterfaceEvents uiObject)
        {
            if (uiObject == null)
            {
                throw new ArgumentNullException(nameof(uiObject));
            }

            uiObject.UIRefresh -= HandleUIRefresh;
            uiObject.UICompteElements -= HandleCompteElements;
            uiObject.UICursorSetDefaut -= HandleCursorSetDefaut;
            uiObject.UICursorSetHourglass -= HandleCursorSetHourglass;
            uiObject.UIProgressBarInitialize -= HandleProgressBarInitialize;
            uiObject.UIProgressBarReset -= HandleProgressBarReset;
            uiObject.UIProgressBarSetValue -= HandleProgressBarSetValue;
            uiObject.UIResetAllStatusInfo -= HandleResetAllStatusInfo;
            uiObject.UIStatusClearInfo -= HandleStatusClearInfo;
            uiObject.UIStatusSetInfo -= HandleStatusSetInfo;
            uiObject.UIChooseOptionsUI -= HandleChooseOptionsUI;
            uiObject.UIChoosePrinterUI -= HandleChoosePrinterUI;
            uiObject.UIGdiPrintPreviewUI -= HandleGdiPrintPreviewUI;
        }

        #region Handle des events venant des UI

        /// <summary>
        /// Each Handle* method ignores the original sender and passes the args on as they are. The
        /// parent therefore sees this control as the sender, never the inner object.
        /// </summary>
        private void HandleCompteElements(object sender, EventArgs e)
        {
            OnParentRequireCompteElements(e);
        }

        /// <summary>
        /// The one relay that stays local: it calls the OnUIRefresh hook and raises no parent
        /// event.
        /// </summary>
        private void HandleUIRefresh(object sender, EventArgs e)
        {
            OnUIRefresh(e);
        }

        private void HandleCursorSetDefaut(object sender, EventArgs e)
        {
            OnParentRequireCursorSetDefaut(e);
        }

        private void HandleCursorSetHourglass(object sender, EventArgs e)
        {
            OnParentRequireCursorSetHourglass(e);
        }

        private void HandleProgressBarInitialize(object sender, ProgressBarInitializeEventArgs e)
        {
            OnParentRequireProgressBarInitialize(e);
        }

        private void HandleProgressBarReset(object sender, EventArgs e)
        {
            OnParentRequireProgressBarReset(e);
        }

        private void HandleProgressBarSetValue(object sender, ProgressBarSetValueEventArgs e)
        {
            OnParentRequireProgressBarSetValue(e);
        }

        private void HandleResetAllStatusInfo(object sender, EventArgs e)
        {
            OnParentRequireResetAllStatusInfo(e);
        }

        private void HandleStatusClearInfo(object sender, EventArgs e)
        {
            OnParentRequireStatusClearInfo(e);
        }

        private void HandleStatusSetInfo(object sender, StatusSetInfoEventArgs e)
        {
            OnParentRequireStatusSetInfo(e);
        }

        private void HandleChooseOptionsUI(object sender, ChooseOptionsEventArgs e)
        {
            OnParentRequireChooseOptionsUI(e);
        }

        private void HandleChoosePrinterUI(object sender, ChoosePrinterEventArgs e)
        {
            OnParentRequireChoosePrinterUI(e);
        }

        private void HandleGdiPrintPreviewUI(object sender, GdiPrintPreviewEventArgs e)
        {
            OnParentRequireGdiPrintPreviewUI(e);
        }

        #endregion

        #endregion

        #region Implementation of the IApplicationSecurity

        /// <summary>
        /// Returns false whenever there is no current user, which includes design mode, and
        /// otherwise leaves the decision to the user object.
        /// </summary>
        public bool IsGranted(string idTypeDroit, TypeAutorisation typeAutorisation)
        {
            if (CurrentUser == null)
            {
                return false;
            }

            return CurrentUser.IsGranted(idTypeDroit, typeAutorisation);
        }

        [Browsable(false), Bindable(false)]
        public BaseUser CurrentUser => DesignMode ? null : Thread.CurrentPrincipal.Identity as BaseUser;

        #endregion Implementation of the IApplicationSecurity

        #region Interaction avec le Parent

        /// <summary>
        /// Each Parent* helper below raises its parent event with this control as the sender,
        /// building fresh args where the event needs them.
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

        protected void ParentProgressBarInitialize(int iMaximum)
        {
            // Wraps the maximum in new args, for example 100 for a bar meant to run from 0 to 100.
            OnParentRequireProgressBarInitialize(new ProgressBarInitializeEventArgs(iMaximum));
        }

        protected void ParentProgressBarReset()
        {
            OnParentRequireProgressBarReset(EventArgs.Empty);
        }

        protected void ParentProgressBarSetValue(int iValeur)
        {
            // Sends the new position of the bar, which should stay within the maximum given at
            // initialization.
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

        protected void ParentStatusSetInfo(int iconIndex, string sMessage)
        {
            // Uses the args constructor that takes no DoEvents flag and passes an empty argument
            // array.
            OnParentRequireStatusSetInfo(new StatusSetInfoEventArgs(iconIndex, sMessage, Array.Empty<object>()));
        }

        protected void ParentStatusSetInfo(int iconIndex, string sMessage, bool bDoEvents)
        {
            // Same as the overload above, but also passes the bDoEvents flag on to the parent.
            OnParentRequireStatusSetInfo(new StatusSetInfoEventArgs(iconIndex, sMessage, bDoEvents, Array.Empty<object>()));
        }

        /// <summary>
        /// Hands over args the caller built, so any result the parent sets on them can be read from
        /// e once this returns.
        /// </summary>
        protected void ParentChoosePrinterUI(ChoosePrinterEventArgs e)
        {
            OnParentRequireChoosePrinterUI(e);
        }

        protected void ParentChooseOptionsUI(ChooseOptionsEventArgs e)
        {
            OnParentRequireChooseOptionsUI(e);
        }

        #endregion
    }
}
