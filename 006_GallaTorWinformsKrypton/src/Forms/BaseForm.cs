using System;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using GallaTor.Data;
using GallaTor.Extensions;
using GallaTor.Objets.Security;
using GallaTor.UI.Core;
using GallaTor.Winforms.Core;

namespace GallaTor.Winforms.Krypton.Forms
{
    public partial class BaseForm : SimpleBaseDataHandlingForm, IApplicationSecurity
    {
        #region Variables privées -> Controles VISUELS

        bool _showBanniere;
        string _titreBanniere;
        string _texteBanniere;
        Image _imageBanniere;

        readonly FormStatusImageSet _statusImageSet;

        #endregion

        #region Constructeur

        /// <summary>
        /// Construction d'une fenetre de base
        /// </summary>
        public BaseForm()
        {
            InitializeComponent();

            // si fenetre enfant mdi, lui interdire l'affichage dans la taskbar (emulation comportement bouton FENETRE du menu drop down item)
            if (IsMdiChild)
                ShowInTaskbar = false;

            // valeurs par défaut
            _showBanniere = false;
            _titreBanniere = WelveLor_Forms.BaseForm_Banner_Default_Title;
            _texteBanniere = WelveLor_Forms.BaseForm_Banner_Default_Text;
            _imageBanniere = WelveLor_Forms.FileBroken;

            _statusImageSet = new FormStatusImageSet();

            // MajBanniere runs here with the default title, text and image so the banner controls
            // are filled even before OnLoad; it runs again after load to place images that could
            // not be shown yet.
            Refresh();
            MajBanniere();
        }

        #endregion

        #region Gestion securite

        #region Interface IApplicationSecurity

        /// <summary>
        /// Indique si l'utilisateur courant a le droit sur la fonctionnalité identifiée
        /// </summary>
        /// <param name="idTypeDroit">Identifiant du type de droit</param>
        /// <param name="typeAutorisation">Type de droit attendu</param>
        /// <returns>True si l'utilisateur a le droit</returns>
        public bool IsGranted(string idTypeDroit, TypeAutorisation typeAutorisation)
        {
            // With no BaseUser as the thread principal's identity, every right is refused; rights are never
            // granted by default.
            if (CurrentUser == null)
                return false;

            // le calcul final des droits est delegue au BaseUser
            return CurrentUser.IsGranted(idTypeDroit, typeAutorisation);
        }

        /// <summary>
        /// Recuperation de l'utilisateur courant
        /// </summary>	
        [Browsable(false)]
        [Bindable(false)]
        public BaseUser CurrentUser
        {
            // The current user is the identity of the thread's principal; an identity of any other
            // type gives null here.
            get { return Thread.CurrentPrincipal.Identity as BaseUser; }
        }

        #endregion

        #endregion

        #region Chargement de la fenetre

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // StatusFormName is filled in OnLoad rather than in the constructor because Name is
            // only known once the designer code of the derived form has run.
            StatusFormName.Text = Name;
            // Starts every form with the cursor back to default, an empty status text, a hidden
            // progress bar and a fresh element count.
            ResetAllStatusInfo();

            if (!DesignMode)
            {
                // The size the form has at first load becomes its minimum, so the user can enlarge
                // the window but never shrink it below its designed layout. This is skipped in the
                // designer, so the form can still be resized while it is being designed.
                MinimumSize = Size; // conserve la taille d'origine
                CursorSetDefaut();
            }

            // regenere la banniere apres le on Load !! sinon affichage impossible des images non standard !!
            MajBanniere();
        }

        #endregion

        #region Event ShowInTaskbar

        /// <summary>
        /// S'assure de l'affichage de l'icone sur la taskbar, a condition que ParentForm == null
        /// </summary>
        [DefaultValue(false)]
        public bool ShowInTaskbar
        {
            // Redeclared only to carry DefaultValue(false) for the designer; the value is still
            // stored by the base Form.
            get { return base.ShowInTaskbar; }
            set { base.ShowInTaskbar = value; }
        }

        #endregion

        #region Handler ExecQuery

        /// <summary>
        /// Connexion des évènements du gestionnaire BaseForm sur l'objet uiObject fourni en paramètre
        /// </summary>
        /// <param name="uiObject">Instance de BaseUIModel implémentant l'interface IUserInterfaceEvents</param>
        protected void ConnectBaseFormEvents(NetFxUIModel uiObject)
        {
            // securite sur le parametre
            if (uiObject == null)
                throw new ArgumentNullException(nameof(uiObject));

            // abonnement aux evenements
            uiObject.UIRefresh += HandleUIRefresh;
            // Every += here must have a matching -= in the DisconnectBaseFormEvents overload of
            // the same type; a missed one keeps this form alive through the event source and fires
            // handlers on a closed form.
            uiObject.UICompteElements += HandleCompteElements;
            uiObject.UICursorSetDefaut += HandleCursorSetDefaut;
            uiObject.UICursorSetHourglass += HandleCursorSetHourglass;
            uiObject.UIProgressBarInitialize += HandleProgressBarInitialize;
            uiObject.UIProgressBarReset += HandleProgressBarReset;
            uiObject.UIProgressBarSetValue += HandleProgressBarSetValue;
            uiObject.UIResetAllStatusInfo += HandleResetAllStatusInfo;
            uiObject.UIStatusClearInfo += HandleStatusClearInfo;
            uiObject.UIStatusSetInfo += HandleStatusSetInfo;

            // connexion des evenements choix imprimantes
            uiObject.UIChooseOptionsUI += ShowChooseOptions;
            uiObject.UIChoosePrinterUI += ShowChoosePrinter;
            uiObject.UIGdiPrintPreviewUI += ShowGdiPrintPreview;

            // Only the NetFxUIModel overload also hands the object to the base class, so the base
            // handlers are connected in addition to the ones above; the matching Disconnect
            // overload must do the same to unsubscribe both sets.
            base.ConnectBaseFormEvents(uiObject);
        }

        /// <summary>
        /// Connexion des évènements du gestionnaire BaseForm sur l'objet uiObject fourni en paramètre
        /// </summary>
        /// <param name="uiObject">Instance de BaseUIModel implémentant l'interface IUserInterfaceEvents</param>
        protected void ConnectBaseFormEvents(IGdiUserInterfaceEvents uiObject)
        {
            // securite sur le parametre
            if (uiObject == null)
                throw new ArgumentNullException(nameof(uiObject));

            // abonnement aux evenements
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

            // connexion des evenements choix imprimantes
            uiObject.UIChooseOptionsUI += ShowChooseOptions;
            uiObject.UIChoosePrinterUI += ShowChoosePrinter;
            uiObject.UIGdiPrintPreviewUI += ShowGdiPrintPreview;
        }

        /// <summary>
        /// Connexion des évènements du gestionnaire BaseForm sur l'objet uiObject fourni en paramètre
        /// </summary>
        /// <param name="uiObject">Instance de BaseUIModel implémentant l'interface IUserInterfaceEvents</param>
        protected void ConnectBaseFormEvents(IUserInterfaceEvents uiObject)
        {
            // securite sur le parametre
            if (uiObject == null)
                throw new ArgumentNullException(nameof(uiObject));

            // abonnement aux evenements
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

            // connexion des evenements choix imprimantes
            uiObject.UIChooseOptionsUI += ShowChooseOptions;
            // This interface offers no GDI preview event, so only the printer and options dialogs
            // are connected here.
            uiObject.UIChoosePrinterUI += ShowChoosePrinter;
        }

        /// <summary>
        /// Connexion des évènements du gestionnaire BaseForm sur l'objet uiObject fourni en paramètre
        /// </summary>
        /// <param name="uiObject">Instance devant implémenter l'interface IUserInterfaceComplientEvents</param>
        protected void ConnectBaseFormEvents(IUserInterfaceComplientEvents uiObject)
        {
            // securite sur le parametre
            if (uiObject == null)
                throw new ArgumentNullException(nameof(uiObject));

            // abonnement aux evenements
            uiObject.ParentRequireCompteElements += HandleCompteElements;
            // This interface has no refresh event, so HandleUIRefresh is never attached through
            // it.
            uiObject.ParentRequireCursorSetDefaut += HandleCursorSetDefaut;
            uiObject.ParentRequireCursorSetHourglass += HandleCursorSetHourglass;
            uiObject.ParentRequireProgressBarInitialize += HandleProgressBarInitialize;
            uiObject.ParentRequireProgressBarReset += HandleProgressBarReset;
            uiObject.ParentRequireProgressBarSetValue += HandleProgressBarSetValue;
            uiObject.ParentRequireResetAllStatusInfo += HandleResetAllStatusInfo;
            uiObject.ParentRequireStatusClearInfo += HandleStatusClearInfo;
            uiObject.ParentRequireStatusSetInfo += HandleStatusSetInfo;

            // connexion des evenements choix imprimantes
            uiObject.ParentRequireChooseOptionsUI += ShowChooseOptions;
            uiObject.ParentRequireChoosePrinterUI += ShowChoosePrinter;
            uiObject.ParentRequireGdiPrintPreviewUI += ShowGdiPrintPreview;
        }

        /// <summary>
        /// Déconnexion des évènements du gestionnaire BaseForm sur l'objet uiObject fourni en paramètre
        /// </summary>
        /// <param name="uiObject">Instance de BaseUIModel implémentant l'interface IUserInterfaceEvents</param>
        protected new void DisconnectBaseFormEvents(NetFxUIModel uiObject)
        {
            // securite sur le parametre
            if (uiObject == null)
                throw new ArgumentNullException(nameof(uiObject));

            // desabonnement aux evenements
            uiObject.UIRefresh -= HandleUIRefresh;
            // Removing a handler that was never attached does nothing, so this can be called even
            // if the connection was partial.
            uiObject.UICompteElements -= HandleCompteElements;
            uiObject.UICursorSetDefaut -= HandleCursorSetDefaut;
            uiObject.UICursorSetHourglass -= HandleCursorSetHourglass;
            uiObject.UIProgressBarInitialize -= HandleProgressBarInitialize;
            uiObject.UIProgressBarReset -= HandleProgressBarReset;
            uiObject.UIProgressBarSetValue -= HandleProgressBarSetValue;
            uiObject.UIResetAllStatusInfo -= HandleResetAllStatusInfo;
            uiObject.UIStatusClearInfo -= HandleStatusClearInfo;
            uiObject.UIStatusSetInfo -= HandleStatusSetInfo;

            // deconnexion des evenements choix imprimantes
            uiObject.UIChooseOptionsUI -= ShowChooseOptions;
            uiObject.UIChoosePrinterUI -= ShowChoosePrinter;
            uiObject.UIGdiPrintPreviewUI -= ShowGdiPrintPreview;

            // Mirrors the base call in ConnectBaseFormEvents so the base class handlers are
            // removed together with these.
            base.DisconnectBaseFormEvents(uiObject);
        }

        /// <summary>
        /// Déconnexion des évènements du gestionnaire BaseForm sur l'objet uiObject fourni en paramètre
        /// </summary>
        /// <param name="uiObject">Instance de BaseUIModel implémentant l'interface IUserInterfaceEvents</param>
        protected void DisconnectBaseFormEvents(IGdiUserInterfaceEvents uiObject)
        {
            // securite sur le parametre
            if (uiObject == null)
                throw new ArgumentNullException(nameof(uiObject));

            // desabonnement aux evenements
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

            // deconnexion des evenements choix imprimantes
            uiObject.UIChooseOptionsUI -= ShowChooseOptions;
            uiObject.UIChoosePrinterUI -= ShowChoosePrinter;
            uiObject.UIGdiPrintPreviewUI -= ShowGdiPrintPreview;
        }

        /// <summary>
        /// Déconnexion des évènements du gestionnaire BaseForm sur l'objet uiObject fourni en paramètre
        /// </summary>
        /// <param name="uiObject">Instance de BaseUIModel implémentant l'interface IUserInterfaceEvents</param>
        protected void DisconnectBaseFormEvents(IUserInterfaceEvents uiObject)
        {
            // securite sur le parametre
            if (uiObject == null)
                throw new ArgumentNullException(nameof(uiObject));

            // desabonnement aux evenements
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

            // deconnexion des evenements choix imprimantes
            uiObject.UIChooseOptionsUI -= ShowChooseOptions;
            // Matches the Connect overload for IUserInterfaceEvents, which subscribes no GDI
            // preview handler.
            uiObject.UIChoosePrinterUI -= ShowChoosePrinter;
        }

        /// <summary>
        /// Déconnexion des évènements du gestionnaire BaseForm sur l'objet uiObject fourni en paramètre
        /// </summary>
        /// <param name="uiObject">Instance devant implémenter l'interface IUserInterfaceComplientEvents</param>
        protected void DisconnectBaseFormEvents(IUserInterfaceComplientEvents uiObject)
        {
            // securite sur le parametre
            if (uiObject == null)
                throw new ArgumentNullException(nameof(uiObject));

            // desabonnement aux evenements
            uiObject.ParentRequireCompteElements -= HandleCompteElements;
            uiObject.ParentRequireCursorSetDefaut -= HandleCursorSetDefaut;
            uiObject.ParentRequireCursorSetHourglass -= HandleCursorSetHourglass;
            uiObject.ParentRequireProgressBarInitialize -= HandleProgressBarInitialize;
            uiObject.ParentRequireProgressBarReset -= HandleProgressBarReset;
            uiObject.ParentRequireProgressBarSetValue -= HandleProgressBarSetValue;
            uiObject.ParentRequireResetAllStatusInfo -= HandleResetAllStatusInfo;
            uiObject.ParentRequireStatusClearInfo -= HandleStatusClearInfo;
            uiObject.ParentRequireStatusSetInfo -= HandleStatusSetInfo;

            // deconnexion des evenements choix imprimantes
            uiObject.ParentRequireChooseOptionsUI -= ShowChooseOptions;
            uiObject.ParentRequireChoosePrinterUI -= ShowChoosePrinter;
            uiObject.ParentRequireGdiPrintPreviewUI -= ShowGdiPrintPreview;
        }

        #endregion

        #region Gestion des controles visables

        #region Evenements liés aux controles visuels

        /// <summary>
        /// Affichage de la barre de status
        /// </summary>
        [Browsable(true)]
        [Category("Apparence")]
        [DefaultValue(false)]
        [Bindable(true)]
        public bool ShowStatusStrip
        {
            get { return statusBar.Visible; }
            set { statusBar.Visible = value; }
        }

        /// <summary>
        /// Affichage du sizing grip de la barre de status
        /// </summary>
        [Browsable(true)]
        [Category("Apparence")]
        [DefaultValue(true)]
        [Bindable(true)]
        public bool ShowSizeGrip
        {
            get { return statusBar.SizingGrip; }
            set { statusBar.SizingGrip = value; }
        }

        /// <summary>
        /// Regarde si la bar de progression est initialisée
        /// </summary>
        protected bool ProgressBarInitialized
        {
            // The bar is visible only between ProgressBarInitialize and ProgressBarReset, so
            // visibility is used as the initialised flag.
            get { return StatusPrgBar.Visible; }
        }

        /// <summary>
        /// Recupere la borne maxi de la progressbar
        /// </summary>
        protected int ProgressBarMaximum
        {
            get { return StatusPrgBar.Maximum; }
        }

        /// <summary>
        /// Recupere la valeur de la progresbar
        /// </summary>
        protected int ProgressBarValue
        {
            get { return StatusPrgBar.Value; }
        }

        #endregion

        #region Méthodes appelées pour déclencher les évènements UI liés aux controles visuels

        /// <summary>
        /// Envoi un event pour informer le form parent d'un changement qui doit etre pris en compte dans le menu, toolbar ou statusbar
        /// </summary>
        protected void RefreshUI()
        {
            // The default OnUIRefresh does nothing; derived forms override it to update their
            // menu, toolbar or status bar.
            OnUIRefresh(EventArgs.Empty);
        }

        /// <summary>
        /// Envoi un event pour informer le form parent d'un changement qui engendrera un changement pour le nombre d'elements
        /// </summary>
        protected void CompteElements()
        {
            // The default OnCompteElements is empty; it is also called at the end of every status
            // reset.
            OnCompteElements(EventArgs.Empty);
        }

        /// <summary>
        /// Envoi un event pour informer le form parent de reinitialiser la barre de progression, 
        /// reset les infos dans la statusbar et replace le curseur par défaut
        /// </summary>
        protected void ResetAllStatusInfo()
        {
            // Resets in order: cursor back to default, status text and icon cleared, progress bar
            // hidden, element count refreshed.
            OnResetAllStatusInfo(EventArgs.Empty);
        }

        /// <summary>
        /// Envoi un event pour placer des informations dans la statusbar
        /// </summary>
        /// <param name="iconIndex">Index de l'icone a afficher</param>
        /// <param name="texte">Texte a afficher</param>
        /// <param name="args">Arguments pour le texte</param>
        protected void StatusSetInfo(int iconIndex, string texte, params object[] args)
        {
            // when NOT having an EventArgs
            OnStatusSetInfo(new StatusSetInfoEventArgs(iconIndex, texte, true, args));
        }

        /// <summary>
        /// Event about setting status infos
        /// </summary>
        /// <param name="iconIndex">Index de l'icone a afficher</param>
        /// <param name="texte">Texte a afficher</param>
        /// <param name="bDoEvents">Autorise Application.DoEvents ?</param>
        /// <param name="args">Arguments pour le texte</param>
        protected void StatusSetInfo(int iconIndex, string texte, bool bDoEvents, params object[] args)
        {
            // when NOT having an EventArgs
            OnStatusSetInfo(new StatusSetInfoEventArgs(iconIndex, texte, bDoEvents, args));
        }

        /// <summary>
        /// Envoi un event pour effacer les informations de la statusbar
        /// </summary>
        protected void StatusClearInfo()
        {
            OnStatusClearInfo(EventArgs.Empty);
        }

        /// <summary>
        /// Envoi un event pour initialiser la barre de progression et la rendre visible
        /// </summary>
        /// <param name="iMax"></param>
        protected void ProgressBarInitialize(int iMax)
        {
            // when NOT having an EventArgs
            OnProgressBarInitialize(new ProgressBarInitializeEventArgs(iMax));
        }

        /// <summary>
        /// Envoi un event pour avancer la barre de progression
        /// </summary>
        /// <param name="iValue"></param>
        protected void ProgressBarSetValue(int iValue)
        {
            // when NOT having an EventArgs
            OnProgressBarSetValue(new ProgressBarSetValueEventArgs(iValue));
        }

        /// <summary>
        /// Envoi un event pour reinitialiser la barre de progression et la rendre invisible
        /// </summary>
        protected void ProgressBarReset()
        {
            // Hides the bar and sets it back to value 0, maximum 1.
            OnProgressBarReset(EventArgs.Empty);
        }

        #endregion

        #region Methode qui déclenche un evenement

        /// <summary>
        /// Methode declenchant les evenements specifiques lies aux ExecQueryEventArgs
        /// </summary>
        /// <param name="e"></param>
        protected override void OnBeginExecQuery(BeginExecQueryEventArgs e)
        {
            base.OnBeginExecQuery(e);
        }

        /// <summary>
        /// Methode declenchant les evenements specifiques lies aux ExecQueryEventArgs
        /// </summary>
        /// <param name="e"></param>
        protected override void OnEndExecQuery(EndExecQueryEventArgs e)
        {
            base.OnEndExecQuery(e);
        }

        /// <summary>
        /// Methode declenchant les evenements specifiques lies aux ExecQueryEventArgs
        /// </summary>
        /// <param name="e"></param>
        protected override void OnExecQueryError(ExecQueryErrorEventArgs e)
        {
            base.OnExecQueryError(e);
        }

        /// <summary>
        /// Methode declenchant les evenements specifiques lies aux LoadDataEventArgs
        /// </summary>
        /// <param name="e"></param>
        protected override void OnBeginLoadData(BeginLoadDataEventArgs e)
        {
            base.OnBeginLoadData(e);
        }

        /// <summary>
        /// Methode declenchant les evenements specifiques lies aux LoadDataEventArgs
        /// </summary>
        /// <param name="e"></param>
        protected override void OnDataLoading(DataLoadingEventArgs e)
        {
            base.OnDataLoading(e);
        }

        /// <summary>
        /// Methode declenchant les evenements specifiques lies aux LoadDataEventArgs
        /// </summary>
        /// <param name="e"></param>
        protected override void OnEndLoadData(EndLoadDataEventArgs e)
        {
            base.OnEndLoadData(e);
        }

        /// <summary>
        /// Renvoi un event pour informer le form parent d'un changement qui doit etre pris en compte dans le menu, toolbar ou statusbar
        /// </summary>
        /// <param name="e">EventArgs</param>
        protected virtual void OnUIRefresh(EventArgs e)
        {
        }

        /// <summary>
        /// Renvoi un event pour informer le form parent d'un changement qui engendrera un changement pour le nombre d'elements
        /// </summary>
        /// <param name="e">EventArgs</param>
        protected virtual void OnCompteElements(EventArgs e)
        {
        }

        /// <summary>
        /// Renvoi un event pour informer le form parent d'initialiser la barre de progression et la rendre visible
        /// </summary>
        /// <param name="e">ProgressBarInitializeEventArgs</param>
        protected virtual void OnProgressBarInitialize(ProgressBarInitializeEventArgs e)
        {
            // control param
            if (e == null)
                throw new ArgumentNullException(nameof(e));

            // barre a 0 par défaut, maxi par defaut fourni par e
            StatusPrgBar.Value = 0;
            // Value is set to 0 before Maximum is changed: if the new maximum is smaller than the
            // previous value, lowering Maximum first is not needed for a valid state, and a later
            // Value outside the range is filtered in OnProgressBarSetValue.
            StatusPrgBar.Maximum = e.Maximum;

            // rendre la barre visible
            StatusPrgBar.Visible = true;

            // necessaire pour evoluer
            Application.DoEvents();
        }

        /// <summary>
        /// Renvoi un event pour informer le form parent de reinitialiser la barre de progression et la rendre invisible
        /// </summary>
        /// <param name="e">EventArgs</param>
        protected virtual void OnProgressBarReset(EventArgs e)
        {
            StatusPrgBar.Visible = false;
            StatusPrgBar.Value = 0;
            // Maximum goes back to 1 rather than 0, so a reset bar still has a non-empty range;
            // Value is set to 0 before that, which keeps Value within the new range.
            StatusPrgBar.Maximum = 1;

            // necessaire pour evoluer
            Application.DoEvents();
        }

        /// <summary>
        /// Renvoi un event pour informer le form parent d'avancer la barre de progression
        /// </summary>
        /// <param name="e">ProgressBarSetValueEventArgs</param>
        protected virtual void OnProgressBarSetValue(ProgressBarSetValueEventArgs e)
        {
            // control param
            if (e == null)
                throw new ArgumentNullException(nameof(e));

            // The progress bar only moves while it is shown; values outside Minimum..Maximum are
            // dropped silently instead of letting the ProgressBar throw, so a caller that sends 11
            // to a bar initialised with Maximum 10 simply sees no change.
            if (!StatusPrgBar.Visible)
                return;
            if (e.Valeur < StatusPrgBar.Minimum)
                return;
            if (e.Valeur > StatusPrgBar.Maximum)
                return;

            // nouvelle valeur
            StatusPrgBar.Value = e.Valeur;

            // necessaire pour evoluer
            Application.DoEvents();
        }

        /// <summary>
        /// Renvoi un event pour informer le form parent de reinitialiser la barre de progression, 
        /// reset les infos dans la statusbar et replace le curseur par défaut
        /// </summary>
        /// <param name="e">EventArgs</param>
        protected virtual void OnResetAllStatusInfo(EventArgs e)
        {
            // back cursor
            base.OnCursorSetDefaut(e);

            // clear status infos
            OnStatusClearInfo(e);

            // reset progressbar
            OnProgressBarReset(e);

            // reset compteur elements
            OnCompteElements(e);
        }

        /// <summary>
        /// Renvoi un event pour informer le form parent d'effacer les informations de la statusbar
        /// </summary>
        /// <param name="e">EventArgs</param>
        protected virtual void OnStatusClearInfo(EventArgs e)
        {
            StatusInfo.Text = string.Empty;
            StatusInfo.Image = null;

            // necessaire pour evoluer
            Application.DoEvents();
        }

        /// <summary>
        /// Renvoi un event pour informer le form parent de placer des informations dans la statusbar
        /// </summary>
        /// <param name="e">StatusSetInfoEventArgs</param>
        protected virtual void OnStatusSetInfo(StatusSetInfoEventArgs e)
        {
            // control param
            if (e == null)
                throw new ArgumentNullException(nameof(e));

            // le texte
            StatusInfo.Text = $"  {e.Message}   ";

            // modifie le statut en fonction du message
            StatusInfo.Image = e.IconIndex == FormIcons.NonDefini ? null : _statusImageSet.GrabImage(e.IconIndex);

            // necessaire pour evoluer
            if (e.DoEvents)
                Application.DoEvents();
        }

        #endregion

        #endregion

        #region Implementation des classes abstraites de DataEvents

        /// <summary>
        /// Implantation d'une requete reset
        /// </summary>
        protected override void ResetQueryAction()
        {
            // The base reset runs first, then the status bar is cleared, so the visible state
            // follows the reset.
            base.ResetQueryAction();

            // renvoi son event
            ResetAllStatusInfo();
        }

        /// <summary>
        /// Requete Begin
        /// </summary>
        /// <param name="e">ExecQueryEventArgs</param>
        protected override void BeginExecQueryAction(BeginExecQueryEventArgs e)
        {
            // venant du simple data handling form
            CursorSetHourglass();
        }

        /// <summary>
        /// Requete End
        /// </summary>
        /// <param name="e">ExecQueryEventArgs</param>
        protected override void EndExecQueryAction(EndExecQueryEventArgs e)
        {
            // venant du simple data handling form
            ResetAllStatusInfo();
        }

        /// <summary>
        /// Requete Error
        /// </summary>
        /// <param name="e">ExecQueryEventArgs</param>
        protected override void ExecQueryErrorAction(ExecQueryErrorEventArgs e)
        {
            // venant du simple data handling form
            ResetAllStatusInfo();
        }

        /// <summary>
        /// Implantation d'une requete reset
        /// </summary>
        protected override void ResetLoadAction()
        {
            // Same order as ResetQueryAction: base reset first, then the status bar is cleared.
            base.ResetLoadAction();

            // renvoi son event
            ResetAllStatusInfo();
        }

        /// <summary>
        /// Chargement de la collection Start
        /// </summary>
        /// <param name="e">LoadDataEventArgs</param>
        protected override void BeginLoadDataAction(BeginLoadDataEventArgs e)
        {
            // safety first
            if (e == null)
                throw new ArgumentNullException(nameof(e));

            // curseur sablier
            CursorSetHourglass();

            // envoi son event de barre de progression
            ProgressBarInitialize(e.Total);
        }

        /// <summary>
        /// Chargement de la collection en cours
        /// </summary>
        /// <param name="e">LoadDataEventArgs</param>
        protected override void DataLoadingAction(DataLoadingEventArgs e)
        {
            // safety first
            if (e == null)
                throw new ArgumentNullException(nameof(e));

            // envoi son event de barre de progression
            ProgressBarSetValue(e.Courant);
        }

        /// <summary>
        /// Chargement de la collection Finie
        /// </summary>
        /// <param name="e">LoadDataEventArgs</param>
        protected override void EndLoadDataAction(EndLoadDataEventArgs e)
        {
            // safety first
            if (e == null)
                throw new ArgumentNullException(nameof(e));

            // renvoi son event
            ResetAllStatusInfo();
        }

        #endregion

        #region Méthodes de gestion des evenements déclenchés par la couche UI

        private void HandleCompteElements(object sender, EventArgs e)
        {
            OnCompteElements(e);
        }

        private void HandleUIRefresh(object sender, EventArgs e)
        {
            OnUIRefresh(e);
        }

        private void HandleCursorSetDefaut(object sender, EventArgs e)
        {
            // Cursor changes go straight to the base class, not through a virtual here, so derived
            // forms cannot intercept them at this level.
            base.OnCursorSetDefaut(e);
        }

        private void HandleCursorSetHourglass(object sender, EventArgs e)
        {
            base.OnCursorSetHourglass(e);
        }

        private void HandleProgressBarInitialize(object sender, ProgressBarInitializeEventArgs e)
        {
            OnProgressBarInitialize(e);
        }

        private void HandleProgressBarReset(object sender, EventArgs e)
        {
            OnProgressBarReset(e);
        }

        private void HandleProgressBarSetValue(object sender, ProgressBarSetValueEventArgs e)
        {
            OnProgressBarSetValue(e);
        }

        private void HandleResetAllStatusInfo(object sender, EventArgs e)
        {
            OnResetAllStatusInfo(e);
        }

        private void HandleStatusClearInfo(object sender, EventArgs e)
        {
            OnStatusClearInfo(e);
        }

        private void HandleStatusSetInfo(object sender, StatusSetInfoEventArgs e)
        {
            OnStatusSetInfo(e);
        }

        #endregion

        #region Gestion des entetes (banniere)

        #region Proprietés en mode design

        /// <summary>
        /// Definit l'affichage de la banniere
        /// </summary>
        [Browsable(true)]
        [Category("Bannière")]
        [DefaultValue(false)]
        [Bindable(true)]
        public bool ShowBanniere
        {
            get { return _showBanniere; }
            set
            {
                _showBanniere = value;
                // Every banner setter redraws at once, so designer and code changes show without a
                // separate refresh.
                MajBanniere();
            }
        }

        /// <summary>
        /// Definit l'image affichée dans la banniere
        /// </summary>
        [Browsable(true)]
        [Category("Bannière")]
        [DefaultValue(typeof(Image), null)]
        [Bindable(true)]
        public Image BanniereImage
        {
            get { return _imageBanniere; }
            set
            {
                _imageBanniere = value;
                MajBanniere();
            }
        }

        /// <summary>
        /// Definit le titre de la banniere
        /// </summary>
        [Browsable(true)]
        [Category("Bannière")]
        [DefaultValue("Saisissez le titre de la bannière")]
        [Bindable(true)]
        public string BanniereTitre
        {
            get { return _titreBanniere; }
            set
            {
                _titreBanniere = value;
                MajBanniere();
            }
        }

        /// <summary>
        /// Definit le texte de la banniere
        /// </summary>
        [Browsable(true)]
        [Category("Bannière")]
        [DefaultValue("Saisissez le texte de la bannière")]
        [Bindable(true)]
        public string BanniereTexte
        {
            get { return _texteBanniere; }
            set
            {
                _texteBanniere = value;
                MajBanniere();
            }
        }

        /// <summary>
        /// Methode privée qui s'occupe de l'affichage des controles de la barre de lavande
        /// </summary>
        void MajBanniere()
        {
            // affichage de titre
            LblTitBanniere.Text = _titreBanniere;

            // affichage de sous titre
            LblTxtBanniere.Text = _texteBanniere;

            // affichage de l'icone
            ImgBanniere.Image = _imageBanniere;

            // affichage du panel
            PanBanniere.SetBounds(-2, -2, Width + 10, PanBanniere.Height);

            // affichage du titre
            LblTitBanniere.SetBounds(78, 3, Width - 87, 22);

            // affichage du nom du service
            LblTxtBanniere.SetBounds(78, 25, Width - 87, 44);

            // affichage de l'image de fond
            PanBanniere.Visible = _showBanniere;
        }

        #endregion

        #endregion

        #region Evenements generiques

        #region Impression

        /// <summary>
        /// Affiche la fenêtre de choix d'une imprimante
        /// </summary>
        /// <param name="e">Les arguments attendus en retour.</param>
        protected void ShowChoosePrinter(ChoosePrinterEventArgs e)
        {
            // securite sur les arguments
            if (e == null)
                throw new ArgumentNullException(nameof(e));

            // Shows the same dialog as when the event comes from a UI object, with this form as
            // sender.
            ShowChoosePrinter(this, e);
        }

        /// <summary>
        /// Affiche la fenêtre de choix d'une imprimante
        /// </summary>
        void ShowChoosePrinter(object sender, ChoosePrinterEventArgs e)
        {
            using (var choosePrinterDialog = new ChoosePrinterDialog())
            {
                // afficher la boite de dialogue
                choosePrinterDialog.ShowDialog(InitialFormPosition.CenterParent, this);

                // chosir les arguments de retour, c'est la fin de l'echange
                e.SetReponse(choosePrinterDialog);
            }
        }

        /// <summary>
        /// Affiche la fenetre de choix des options d'impression
        /// </summary>
        /// <param name="sender">Expediteur</param>
        /// <param name="e">Evénements sur les options d'impression.</param>
        void ShowChooseOptions(object sender, ChooseOptionsEventArgs e)
        {
            // The options dialog receives the event arguments so it can start from the values the
            // caller supplied.
            using (var impressionOptions = new ChooseOptionsDialog(e))
            {
                // afficher la boite de dialogue
                impressionOptions.ShowDialog(InitialFormPosition.CenterParent, this);

                // chosir les arguments de retour, c'est la fin de l'echange
                e.SetReponse(impressionOptions);
            }
        }

        /// <summary>
        /// Affiche la boite de dialogue des fenêtres d'aperçu
        /// </summary>
        void ShowGdiPrintPreview(object sender, GdiPrintPreviewEventArgs e)
        {
            using (PrintPreviewDialog printPreviewDialog = new PrintPreviewDialog())
            {
                // The preview only displays e.Document; the document is not disposed here.
                printPreviewDialog.Document = e.Document;

                // reglage du controle d'apercu
                PrintPreviewControl printPreviewControl = printPreviewDialog.PrintPreviewControl;
                printPreviewControl.AutoZoom = false;
                printPreviewControl.UseAntiAlias = true;
                // AutoZoom is off so the fixed zoom of 1 (100 %) is kept instead of being fitted
                // to the window.
                printPreviewControl.Zoom = 1;

                // Affichage de la boite de dialogue
                printPreviewDialog.ShowDialog();
            }

            // indicate : handled
            e.Handled = true;
        }

        #endregion

        #endregion
    }
}
