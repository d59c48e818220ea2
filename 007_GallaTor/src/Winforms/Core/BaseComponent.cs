/*
 * A non-visual WinForms component base that relays status-bar, cursor, progress-bar and dialog
 * requests from an attached UI object up to a parent, and tracks its own initialization state.
 * Each signal follows one path: an event on an IGdiUserInterfaceEvents object reaches a private
 * Handle method, which calls the matching protected virtual On method, which raises a public
 * ParentRequire event for the host to handle. Derived classes can also start a signal directly
 * through the protected Parent helper methods, which build the argument objects.
 * ConnectBaseFormEvents must be called before any forwarding happens, and DisconnectBaseFormEvents
 * undoes it. Security checks go through the thread principal's identity, with an extra design-time
 * check that turns the user into null.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Security.Principal;
using System.Threading;

using GallaTor.Objets.Security;
using GallaTor.UI.Core;
using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Core
{
    /// <summary>
    /// Serves as a base class: derived components raise requests through the protected helpers or
    /// by overriding the On methods, and the form hosting the component subscribes to the public
    /// ParentRequire events to act on them.
    /// </summary>
    public class BaseComponent : Component, ISupportInitializeNotification, IUserInterfaceComplientEvents, IWinApplicationSecurity
    {
        #region Constructeur
        /// <summary>
        /// Does no setup of its own; both initialization flags start false until BeginInit or
        /// EndInit runs.
        /// </summary>
        public BaseComponent()
            : base()
        {
        }
        #endregion


        #region Statut du composant
        /// <summary>
        /// Shows the combined design-time check in the property grid under Debugging, so a
        /// developer can see which mode the component believes it is in.
        /// </summary>
        [Browsable(true), Category("Debugging"), Bindable(true)]
        public bool IsDesignMode
        {
            get
            {
                return this.DesignMode;
            }
        }
        #endregion


        #region Propriétés calculées
        /// <summary>
        /// Hides the base Component.DesignMode, so code that reads DesignMode through this class or
        /// a derived class gets this combined check. Code that reads it through a Component
        /// reference still gets the base value.
        /// </summary>
        protected bool DesignMode
        {
            get
            {
                // The base value is true only once a designer site is assigned and reports design
                // mode. It is false inside constructors, because a Component has no site during
                // construction.
                if(base.DesignMode == true)
                    return true;
                // The license manager's usage mode is already Designtime while the designer
                // constructs the component. This covers the constructor phase that the site-based
                // check misses.
                if(LicenseManager.UsageMode == LicenseUsageMode.Designtime) // ---> Studio
                    return true;
                return false;
            }
        }
        #endregion


        #region Hérite de : ISupportInitializeNotifications

        #region Evènement Initialized
        /***************************************************************
         * Evènement Initialized --> public                            *
         ***************************************************************/
        public delegate void InitializedEventHandler(object sender, EventArgs e);

        /// <summary>
        /// Raised by EndInit after both flags have been updated, so handlers already see
        /// IsInitialized as true and Initializing as false.
        /// </summary>
        public event EventHandler Initialized;
        #endregion

        #region OnInitialized()
        /***************************************************************
         * OnInitialized() --> protected / virtual                     *
         ***************************************************************/
        protected virtual void OnInitialized(EventArgs e)
        {
            // The null-conditional call reads the delegate once, so no subscriber means nothing
            // happens and no exception is thrown.
            this.Initialized?.Invoke(this, e);
        }
        #endregion

        #region OnBeginInit()
        /***************************************************************
         * OnBeginInit() --> protected / virtual                       *
         ***************************************************************/
        protected virtual void OnBeginInit()
        {
            // Overrides should call the base method, or the two flags will no longer reflect the
            // BeginInit/EndInit bracket.
            this.Initializing = true;
            this.IsInitialized = false;
        }
        #endregion
        #region OnEndInit()
        /***************************************************************
         * OnEndInit() --> protected / virtual                         *
         ***************************************************************/
        protected virtual void OnEndInit()
        {
            // Leaves the component marked initialized. Another BeginInit call sets the flags back
            // to Initializing true and IsInitialized false.
            this.Initializing = false;
            this.IsInitialized = true;
        }
        #endregion


        #region Hérite de ISupportInitialize
        /***************************************************************
         * BeginInit() --> public                                      *
         ***************************************************************/
        public void BeginInit()
        {
            // Designer-generated code calls BeginInit before assigning properties and EndInit
            // afterwards. Between the two calls, Initializing is true.
            this.OnBeginInit();
        }
        #endregion

        #region Hérite de ISupportInitialize
        /***************************************************************
         * EndInit() --> public                                        *
         ***************************************************************/
        public void EndInit()
        {
            // The flags are set first and the notification is raised second. Swapping these two
            // steps would let Initialized handlers observe IsInitialized still false.
            this.OnEndInit();
            this.OnInitialized(EventArgs.Empty);
        }
        #endregion

        #region Propriété IsInitialized --> Hérite de ISupportInitializeNotification
        /***************************************************************
         * IsInitialized --> public Boolean                                  *
         ***************************************************************/
        public Boolean IsInitialized { get; private set; }
        #endregion

        #region Property Initializing
        /***************************************************************
         * Initializing --> public Boolean                                  *
         ***************************************************************/
        public bool Initializing { get; private set; }
        #endregion
        #endregion


        #region Section des relations avec le parent

        #region Action RequireCursorSetHourglass
        /********************************************************************
         * RequireCursorSetHourglass --> public Event                       *
         * Changement du curseur sur le Parent                              *
         ********************************************************************/
        [Category("Interaction avec le Parent"),
         Description("Evènement à lier au changement de curseur sur le Parent"),
         Browsable(true)]
        public event EventHandler ParentRequireCursorSetHourglass;

        /// <summary>
        /// Each OnParentRequire method below raises its event with this component as sender and
        /// does nothing when no handler is attached. Derived classes can override one to intercept
        /// or change a request before the parent sees it, but must call the base method for the
        /// event to fire.
        /// </summary>
        protected virtual void OnParentRequireCursorSetHourglass(EventArgs e)
        {
            this.ParentRequireCursorSetHourglass?.Invoke(this, e);
        }
        #endregion

        #region Action RequireCursorSetDefaut
        /********************************************************************
         * RequireCursorSetDefaut --> public Event                          *
         * Changement du curseur sur le Parent                              *
         ********************************************************************/
        [Category("Interaction avec le Parent"),
         Description("Evènement à lier au changement de curseur sur le Parent"),
         Browsable(true)]
        public event EventHandler ParentRequireCursorSetDefaut;

        protected virtual void OnParentRequireCursorSetDefaut(EventArgs e)
        {
            this.ParentRequireCursorSetDefaut?.Invoke(this, e);
        }
        #endregion

        #region Action RequireCompteElements
        /********************************************************************
         * RequireCompteElements --> public Event                           *
         * Nécessité de compter les éléments sur le Parent                  *
         ********************************************************************/
        [Category("Interaction avec le Parent"),
         Description("Evènement à lier à la nécessité de compter les éléments sur le Parent"),
         Browsable(true)]
        public event EventHandler ParentRequireCompteElements;

        /// <summary>
        /// Has two callers: HandleCompteElements, for requests coming from an attached UI object,
        /// and ParentCompteElements, for requests made by the component itself.
        /// </summary>
        protected virtual void OnParentRequireCompteElements(EventArgs e)
        {
            this.ParentRequireCompteElements?.Invoke(this, e);
        }
        #endregion

        #region Action RequireResetAllStatusInfo
        /********************************************************************
         * RequireResetAllStatusInfo --> public Event                       *
         * Nécessité de mettre à zéro la barre d'état sur le Parent         *
         ********************************************************************/
        [Category("Interaction avec le Parent"),
         Description("Evènement à lier à la nécessité de mettre à zéro la barre d'état sur le Parent"),
         Browsable(true)]
        public event EventHandler ParentRequireResetAllStatusInfo;

        protected virtual void OnParentRequireResetAllStatusInfo(EventArgs e)
        {
            this.ParentRequireResetAllStatusInfo?.Invoke(this, e);
        }
        #endregion

        #region Action RequireStatusSetInfo
        /********************************************************************
         * RequireStatusSetInfo --> public Event                            *
         * Nécessité de mettre à jour la barre d'état sur le Parent         *
         ********************************************************************/
        [Category("Interaction avec le Parent"),
         Description("Evènement à lier à la nécessité de mettre à jour la barre d'état sur le Parent"),
         Browsable(true)]
        public event EventHandler<StatusSetInfoEventArgs> ParentRequireStatusSetInfo;

        /// <summary>
        /// The StatusSetInfoEventArgs instance goes to handlers unchanged. It carries the icon
        /// index, the message and, with the three-argument helper, the DoEvents flag.
        /// </summary>
        protected virtual void OnParentRequireStatusSetInfo(StatusSetInfoEventArgs e)
        {
            this.ParentRequireStatusSetInfo?.Invoke(this, e);
        }
        #endregion

        #region Action RequireStatusClearInfo
        /********************************************************************
         * RequireStatusClearInfo --> public Event                          *
         * Nécessité d'effacer la barre d'état sur le Parent                *
         ********************************************************************/
        [Category("Interaction avec le Parent"),
         Description("Evènement à lier à la nécessité d'effacer la barre d'état sur le Parent"),
         Browsable(true)]
        public event EventHandler ParentRequireStatusClearInfo;

        protected virtual void OnParentRequireStatusClearInfo(EventArgs e)
        {
            this.ParentRequireStatusClearInfo?.Invoke(this, e);
        }
        #endregion

        #region Action RequireProgressBarInitialize
        /********************************************************************
         * RequireProgressBarInitialize --> public Event                    *
         * Nécessité d'initialiser la barre de progression dans la barre    *
         * d'état du Parent
         ********************************************************************/
        [Category("Interaction avec le Parent"),
         Description("Evènement à lier à la nécessité d'initialiser la barre de progression dans la barre d'état du Parent"),
         Browsable(true)]
        public event EventHandler<ProgressBarInitializeEventArgs> ParentRequireProgressBarInitialize;

        /// <summary>
        /// The arguments carry the maximum supplied by ParentProgressBarInitialize, or the one from
        /// the attached UI object when the request is forwarded.
        /// </summary>
        protected virtual void OnParentRequireProgressBarInitialize(ProgressBarInitializeEventArgs e)
        {
            this.ParentRequireProgressBarInitialize?.Invoke(this, e);
        }
        #endregion

        #region Action RequireProgressBarSetValue
        /********************************************************************
         * RequireProgressBarSetValue --> public Event                      *
         * Nécessité de mettre à jour la barre de progression dans la barre *
         * d'état du Parent                               *
         ********************************************************************/
        [Category("Interaction avec le Parent"),
         Description("Evènement à lier à la nécessité de mettre à jour la barre de progression dans la barre d'état du Parent"),
         Browsable(true)]
        public event EventHandler<ProgressBarSetValueEventArgs> ParentRequireProgressBarSetValue;

        /// <summary>
        /// Receives progress values from ParentProgressBarSetValue or from a forwarded
        /// UIProgressBarSetValue event.
        /// </summary>
        protected virtual void OnParentRequireProgressBarSetValue(ProgressBarSetValueEventArgs e)
        {
            this.ParentRequireProgressBarSetValue?.Invoke(this, e);
        }
        #endregion

        #region Action RequireProgressBarReset
        /********************************************************************
         * RequireProgressBarReset --> public Event                         *
         * Nécessité de réinitialiser la barre de progression dans la barre *
         * d'état du Parent                                   *
         ********************************************************************/
        [Category("Interaction avec le Parent"),
         Description("Evènement à lier à la nécessité de réinitialiser la barre de progression dans la barre d'état du Parent"),
         Browsable(true)]
        public event EventHandler ParentRequireProgressBarReset;

        protected virtual void OnParentRequireProgressBarReset(EventArgs e)
        {
            this.ParentRequireProgressBarReset?.Invoke(this, e);
        }
        #endregion

        #region Action ParentRequireChooseOptionsUI
        /********************************************************************
         * ParentRequireChooseOptionsUI --> public Event                       *
         * Nécessité d'afficher la fenêtre de choix de l'imprimante    *
         ********************************************************************/
        [Category("Interaction avec le Parent"),
         Description("Evènement à lier à la nécessité d'afficher la fenêtre de choix de l'imprimante"),
         Browsable(true)]
        public event EventHandler<ChooseOptionsEventArgs> ParentRequireChooseOptionsUI;

        /// <summary>
        /// The same argument object the caller passed in goes to the handlers. Because invocation
        /// is synchronous, anything a handler writes into it can be read by the caller once this
        /// call returns.
        /// </summary>
        protected virtual void OnParentRequireChooseOptionsUI(ChooseOptionsEventArgs e)
        {
            this.ParentRequireChooseOptionsUI?.Invoke(this, e);
        }
        #endregion

        #region Action ParentRequireChoosePrinterUI
        /********************************************************************
         * ParentRequireChoosePrinterUI --> public Event                       *
         * Nécessité d'afficher la fenêtre de choix d'éléments par l'utilisateur    *
         ********************************************************************/
        [Category("Interaction avec le Parent"),
         Description("Evènement à lier à la nécessité d'afficher la fenêtre de choix d'éléments par l'utilisateur"),
         Browsable(true)]
        public event EventHandler<ChoosePrinterEventArgs> ParentRequireChoosePrinterUI;

        /// <summary>
        /// Works like the options request: the caller's ChoosePrinterEventArgs goes straight
        /// through and can carry a result back after the handlers run.
        /// </summary>
        protected virtual void OnParentRequireChoosePrinterUI(ChoosePrinterEventArgs e)
        {
            this.ParentRequireChoosePrinterUI?.Invoke(this, e);
        }
        #endregion

        #region Evènement ParentRequireGdiPrintPreviewUI
        /********************************************************************
         * ParentRequireGdiPrintPreviewUI --> public Event                  *
         * Nécessité d'afficher la fenêtre de prévisualisation d'un état
         ********************************************************************/
        [Category("Interaction avec le Parent"),
         Description("Evènement à lier à la nécessité d'afficher la fenêtre de prévisualisation d'un état"),
         Browsable(true)]
        public event EventHandler<GdiPrintPreviewEventArgs> ParentRequireGdiPrintPreviewUI;

        /// <summary>
        /// Can only be reached through a forwarded UIGdiPrintPreviewUI event, because no protected
        /// helper in this class raises it directly.
        /// </summary>
        protected virtual void OnParentRequireGdiPrintPreviewUI(GdiPrintPreviewEventArgs e)
        {
            this.ParentRequireGdiPrintPreviewUI?.Invoke(this, e);
        }
        #endregion

        #region Evénement UIReset - RefreshUI
        /********************************************************************
         * UIReset --> protected Event  - RefreshUI                       *
         ********************************************************************/
        protected virtual void OnUIRefresh(EventArgs e)
        {
        }

        /// <summary>
        /// UIRefresh is not re-raised to the parent. It ends in the virtual OnUIRefresh, which is
        /// empty here, so a refresh does nothing unless a derived class overrides it.
        /// </summary>
        protected void RefreshUI()
        {
            this.OnUIRefresh(EventArgs.Empty);
        }
        // ---> Lien dynamique de l'évènement UIReset
        protected void ConnectBaseFormEvents(IGdiUserInterfaceEvents uiObject)
        {
            // The argument is checked before any subscription, so a null argument throws without
            // leaving the component partly wired.
            if(uiObject == null) throw new ArgumentNullException("uiObject");
            // Each of the thirteen events of the UI object is wired to one private handler.
            // Calling this twice for the same object subscribes twice, and every request is then
            // forwarded twice.
            uiObject.UIRefresh += this.HandleUIRefresh;
            uiObject.UICompteElements += this.HandleCompteElements;
            uiObject.UICursorSetDefaut += this.HandleCursorSetDefaut;
            uiObject.UICursorSetHourglass += this.HandleCursorSetHourglass;
            uiObject.UIProgressBarInitialize += this.HandleProgressBarInitialize;
            uiObject.UIProgressBarReset += this.HandleProgressBarReset;
            uiObject.UIProgressBarSetValue += this.HandleProgressBarSetValue;
            uiObject.UIResetAllStatusInfo += this.HandleResetAllStatusInfo;
            uiObject.UIStatusClearInfo += this.HandleStatusClearInfo;
            uiObject.UIStatusSetInfo += this.HandleStatusSetInfo;
            uiObject.UIChooseOptionsUI += this.HandleChooseOptionsUI;
            uiObject.UIChoosePrinterUI += this.HandleChoosePrinterUI;
            uiObject.UIGdiPrintPreviewUI += this.HandleGdiPrintPreviewUI;
        }
        // ---> Liberation dynamique de l'évènement UIReset
        protected void DisconnectBaseFormEvents(IGdiUserInterfaceEvents uiObject)
        {
            // Throws on null in the same way as ConnectBaseFormEvents, before touching any event.
            if(uiObject == null) throw new ArgumentNullException("uiObject");
            // Removes exactly the handlers that ConnectBaseFormEvents added, in the same order. If
            // a UI object is never disconnected, it keeps a reference to this component through
            // its event lists.
            uiObject.UIRefresh -= this.HandleUIRefresh;
            uiObject.UICompteElements -= this.HandleCompteElements;
            uiObject.UICursorSetDefaut -= this.HandleCursorSetDefaut;
            uiObject.UICursorSetHourglass -= this.HandleCursorSetHourglass;
            uiObject.UIProgressBarInitialize -= this.HandleProgressBarInitialize;
            uiObject.UIProgressBarReset -= this.HandleProgressBarReset;
            uiObject.UIProgressBarSetValue -= this.HandleProgressBarSetValue;
            uiObject.UIResetAllStatusInfo -= this.HandleResetAllStatusInfo;
            uiObject.UIStatusClearInfo -= this.HandleStatusClearInfo;
            uiObject.UIStatusSetInfo -= this.HandleStatusSetInfo;
            uiObject.UIChooseOptionsUI -= this.HandleChooseOptionsUI;
            uiObject.UIChoosePrinterUI -= this.HandleChoosePrinterUI;
            uiObject.UIGdiPrintPreviewUI -= this.HandleGdiPrintPreviewUI;
        }
        #endregion
        #endregion


        #region Event Handlers
        /// <summary>
        /// Each handler below ignores the original sender and passes only the event arguments on.
        /// Parent subscribers therefore see this component as the sender, not the UI object that
        /// raised the event.
        /// </summary>
        private void HandleCompteElements(object sender, EventArgs e)
        {
            this.OnParentRequireCompteElements(e);
        }

        /// <summary>
        /// Goes to the overridable refresh hook instead of a public event, so only derived classes
        /// react to it.
        /// </summary>
        private void HandleUIRefresh(object sender, EventArgs e)
        {
            this.OnUIRefresh(e);
        }

        /// <summary>
        /// Forwards the restore-cursor request unchanged.
        /// </summary>
        private void HandleCursorSetDefaut(object sender, EventArgs e)
        {
            this.OnParentRequireCursorSetDefaut(e);
        }

        /// <summary>
        /// Forwards the hourglass request. The host is expected to pair it with a later set-default
        /// request.
        /// </summary>
        private void HandleCursorSetHourglass(object sender, EventArgs e)
        {
            this.OnParentRequireCursorSetHourglass(e);
        }

        /// <summary>
        /// The progress arguments pass through unchanged, so the parent sees the maximum chosen by
        /// the UI object.
        /// </summary>
        private void HandleProgressBarInitialize(object sender, ProgressBarInitializeEventArgs e)
        {
            this.OnParentRequireProgressBarInitialize(e);
        }
        /// <summary>
        /// Reset carries no data, so the plain EventArgs from the source is passed on.
        /// </summary>
        private void HandleProgressBarReset(object sender, EventArgs e)
        {
            this.OnParentRequireProgressBarReset(e);
        }

        /// <summary>
        /// Forwards the progress value from the UI object without checking it against the maximum
        /// set earlier.
        /// </summary>
        private void HandleProgressBarSetValue(object sender, ProgressBarSetValueEventArgs e)
        {
            this.OnParentRequireProgressBarSetValue(e);
        }

        /// <summary>
        /// Forwards the request to clear all status information.
        /// </summary>
        private void HandleResetAllStatusInfo(object sender, EventArgs e)
        {
            this.OnParentRequireResetAllStatusInfo(e);
        }

        /// <summary>
        /// Forwards the status-clear request as is.
        /// </summary>
        private void HandleStatusClearInfo(object sender, EventArgs e)
        {
            this.OnParentRequireStatusClearInfo(e);
        }

        /// <summary>
        /// Passes the status arguments on, including any DoEvents flag the UI object set.
        /// </summary>
        private void HandleStatusSetInfo(object sender, StatusSetInfoEventArgs e)
        {
            this.OnParentRequireStatusSetInfo(e);
        }


        /// <summary>
        /// Passing the same argument object on keeps the request-response path through to the
        /// original UI object's caller intact.
        /// </summary>
        private void HandleChooseOptionsUI(object sender, ChooseOptionsEventArgs e)
        {
            this.OnParentRequireChooseOptionsUI(e);
        }

        /// <summary>
        /// Passes the printer-choice arguments through so the UI object can read the selection
        /// after the parent's handlers return.
        /// </summary>
        private void HandleChoosePrinterUI(object sender, ChoosePrinterEventArgs e)
        {
            this.OnParentRequireChoosePrinterUI(e);
        }
        /// <summary>
        /// Forwards the print-preview arguments unchanged to the parent's handlers.
        /// </summary>
        private void HandleGdiPrintPreviewUI(object sender, GdiPrintPreviewEventArgs e)
        {
            this.OnParentRequireGdiPrintPreviewUI(e);
        }

        #endregion


        #region Hérite de IWinApplicationSecurity
        /********************************************************************
         * Méthode IsGranted() --> Implémentation de l'interface IWinApplicationSecurity         *
         * Entrée :Type String (ID du type de droit)
         * Entrée :Type TypeAutorisation (Type d'accès au droit)
         * Sortie :Type Boolean (Vrai/Faux)
         * Description : indique si l'utilisateur connecté a le droit d'utilisation de la fonctionnalité sécurisée
         ********************************************************************/
        public bool IsGranted(string idTypeDroit, TypeAutorisation typeAutorisation)
        {
            // With no recognised user, including every design-time call because CurrentUser
            // returns null then, every right is refused. Otherwise the WinUser decides.
            if(this.CurrentUser == null) return false;
            return this.CurrentUser.IsGranted(idTypeDroit, typeAutorisation);
        }
        #endregion


        #region Propriété CurrentUser --> Hérite de IWinApplicationSecurity
        /********************************************************************
         * Propriété CurrentUser --> Implémentation de l'interface IWinApplicationSecurity         *
         * Entrée :Rien
         * Sortie :Type WinUser : Utilisateur connecté
         * Description : Retourne l'utilisateur connecté
         ********************************************************************/
        [Browsable(false),
         Bindable(false)]
        public WinUser CurrentUser
        {
            get
            {
                // At design time there is no application user, so null is returned without reading
                // the thread principal.
                if(this.DesignMode) return null;
                IPrincipal ip = Thread.CurrentPrincipal;
                // The cast gives null when the identity is not a WinUser, such as a default
                // Windows or generic identity. IsGranted then refuses every right.
                return ip.Identity as WinUser; // Retourne l'objet de sécurité de l'utilisateur
            }
        }
        #endregion


        #region Méthodes protégées
        /// <summary>
        /// The protected helpers below let a derived component start a request itself. Each one
        /// builds fresh arguments, or reuses EventArgs.Empty, and calls the matching virtual
        /// method, so overrides of those methods also see these requests.
        /// </summary>
        protected void ParentCompteElements()
        {
            this.OnParentRequireCompteElements(EventArgs.Empty);
        }

        protected void ParentCursorSetDefaut()
        {
            this.OnParentRequireCursorSetDefaut(EventArgs.Empty);
        }

        protected void ParentCursorSetHourglass()
        {
            // A derived component would normally call this before a long operation and
            // ParentCursorSetDefaut afterwards. Nothing here enforces that pairing.
            this.OnParentRequireCursorSetHourglass(EventArgs.Empty);
        }

        protected void ParentProgressBarInitialize(Int32 iMaximum)
        {
            // The maximum is wrapped as given. For example, passing 100 lets a parent size its bar
            // so that ParentProgressBarSetValue(50) marks the halfway point.
            this.OnParentRequireProgressBarInitialize(new ProgressBarInitializeEventArgs(iMaximum));
        }

        protected void ParentProgressBarReset()
        {
            // Sends a reset with no data, typically after the last progress value has been
            // reported.
            this.OnParentRequireProgressBarReset(EventArgs.Empty);
        }

        protected void ParentProgressBarSetValue(Int32 iValeur)
        {
            // Each call allocates a new arguments object, so handlers can keep the one they
            // receive without it changing later.
            this.OnParentRequireProgressBarSetValue(new ProgressBarSetValueEventArgs(iValeur));
        }

        protected void ParentResetAllStatusInfo()
        {
            // Asks the parent to reset all of its status information at once.
            this.OnParentRequireResetAllStatusInfo(EventArgs.Empty);
        }

        /// <summary>
        /// Asks the parent to clear its status text without a replacement message.
        /// </summary>
        protected void ParentStatusClearInfo()
        {
            this.OnParentRequireStatusClearInfo(EventArgs.Empty);
        }

        protected void ParentStatusSetInfo(Int32 iconIndex, String sMessage)
        {
            // The two-argument form leaves the DoEvents option to the StatusSetInfoEventArgs
            // constructor's own default.
            this.OnParentRequireStatusSetInfo(new StatusSetInfoEventArgs(iconIndex, sMessage));
        }

        protected void ParentStatusSetInfo(Int32 iconIndex, String sMessage, Boolean bDoEvents)
        {
            // Passes bDoEvents along explicitly, so the parent can decide whether to process
            // pending messages after showing the text during a long loop.
            this.OnParentRequireStatusSetInfo(new StatusSetInfoEventArgs(iconIndex, sMessage, bDoEvents));
        }

        protected void ParentChoosePrinterUI(ChoosePrinterEventArgs e)
        {
            // The caller builds the arguments and keeps the reference, so it can read whatever the
            // parent's handlers put into it once this call returns.
            this.OnParentRequireChoosePrinterUI(e);
        }

        protected void ParentChooseOptionsUI(ChooseOptionsEventArgs e)
        {
            // Same request-response pattern as the printer helper: the arguments are created and
            // owned by the caller and read back after the synchronous call.
            this.OnParentRequireChooseOptionsUI(e);
        }
        #endregion
    }
}
