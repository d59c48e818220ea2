using System;
using System.Collections.Generic;
using System.Windows.Media;
using GallaTor.DesignPatterns.Mvvm.Model;
using GallaTor.DesignPatterns.Mvvm.ViewModel;
using GallaTor.UI.Core;
using GallaTor.UI.Wpf.Core;
using GallaTor.UI.Wpf.ViewModel.Framework;

namespace GallaTor.UI.Wpf.ViewModel
{
    /// <summary>
    /// Window view model owning the banner, the status bar and the menu, and relaying the status
    /// events of the control view models attached to it into its own status bar.
    /// </summary>
    public abstract class WindowViewModel : ClosableViewModel
    {
        private string _displayName;
        private ImageSource _displayImage;

        /// <summary>
        /// Keyed by VMUid so one view model is attached at most once and its handlers are never
        /// added twice.
        /// </summary>
        private readonly Dictionary<Guid, UserControlViewModel> _dicRegistredViewModels
            = new Dictionary<Guid, UserControlViewModel>();

        private WindowBannerViewModel _banniere = new WindowBannerViewModel();
        private WindowStatusBarViewModel _status = new WindowStatusBarViewModel();

        protected WindowViewModel(ModelBase model, string displayName, ImageSource displayImage) : base(model)
        {
            this._displayName = displayName;
            this._displayImage = displayImage;
            Menu = new List<MenuItemViewModel>();
        }

        public virtual string DisplayName
        {
            get => this._displayName;

            protected set
            {
                if (!Equals(value, this._displayName))
                {
                    this._displayName = value;
                    RaisePropertyChanged(nameof(DisplayName));
                }
            }
        }

        public virtual ImageSource DisplayImage
        {
            get => this._displayImage;

            protected set
            {
                if (!Equals(value, this._displayImage))
                {
                    this._displayImage = value;
                    RaisePropertyChanged(nameof(DisplayImage));

                }
            }
        }

        public WindowBannerViewModel Banniere
        {
            get => this._banniere;

            protected set
            {
                if (!Equals(value, this._banniere))
                {
                    this._banniere = value;
                    RaisePropertyChanged(nameof(Banniere));
                }
            }
        }

        public WindowStatusBarViewModel Status
        {
            get => this._status;

            protected set
            {
                if (!Equals(value, this._status))
                {
                    this._status = value;
                    RaisePropertyChanged(nameof(Status));
                }
            }
        }

        public void AttachViewModel(UserControlViewModel vm)
        {
            if (vm == null) return;
            // A second attach of the same VMUid is ignored, so each handler is subscribed once.
            if (this._dicRegistredViewModels.ContainsKey(vm.VMUid)) return; // Aucun On sort

            this._dicRegistredViewModels.Add(vm.VMUid, vm);

            this._dicRegistredViewModels[vm.VMUid].UIProgressBarInitialize += HandleUIProgressBarInitialize;
            this._dicRegistredViewModels[vm.VMUid].UIProgressBarReset += HandleUIProgressBarReset;
            this._dicRegistredViewModels[vm.VMUid].UIProgressBarSetValue += HandleUIProgressBarSetValue;
            this._dicRegistredViewModels[vm.VMUid].UIResetAllStatusInfo += HandleUIResetAllStatusInfo;
            this._dicRegistredViewModels[vm.VMUid].UIStatusClearInfo += HandleUIStatusClearInfo;
            this._dicRegistredViewModels[vm.VMUid].UIStatusSetInfo += HandleUIStatusSetInfo;
        }

        public void DetachViewModel(ViewModelBase vm)
        {
            if (vm == null) return;
            // Handlers are removed from the instance stored at attach time, looked up by VMUid,
            // which need not be the passed object if another one shares that VMUid.
            if (!this._dicRegistredViewModels.ContainsKey(vm.VMUid)) return; // Rien On sort

            this._dicRegistredViewModels[vm.VMUid].UIProgressBarInitialize -= HandleUIProgressBarInitialize;
            this._dicRegistredViewModels[vm.VMUid].UIProgressBarReset -= HandleUIProgressBarReset;
            this._dicRegistredViewModels[vm.VMUid].UIProgressBarSetValue -= HandleUIProgressBarSetValue;
            this._dicRegistredViewModels[vm.VMUid].UIResetAllStatusInfo -= HandleUIResetAllStatusInfo;
            this._dicRegistredViewModels[vm.VMUid].UIStatusClearInfo -= HandleUIStatusClearInfo;
            this._dicRegistredViewModels[vm.VMUid].UIStatusSetInfo -= HandleUIStatusSetInfo;

            this._dicRegistredViewModels.Remove(vm.VMUid);
        }

        public void DetachAllViewModel()
        {
            // Return early on an empty dictionary; the do-while below would otherwise dequeue from
            // an empty queue and throw.
            if (this._dicRegistredViewModels.Count == 0) return;

            // Keys are copied first because DetachViewModel removes entries, and removing while
            // enumerating the dictionary keys would throw.
            Queue<Guid> listueKeys = new Queue<Guid>();
            foreach (Guid vmKey in this._dicRegistredViewModels.Keys) listueKeys.Enqueue(vmKey);
            do
            {
                var key = listueKeys.Dequeue();

                DetachViewModel(this._dicRegistredViewModels[key]);

            } while (listueKeys.Count != 0);
        }


        private void HandleUIProgressBarInitialize(object sender, ProgressBarInitializeEventArgs e)
        {
            OnUIProgressBarInitialize(e);
        }

        private void HandleUIProgressBarReset(object sender, EventArgs e)
        {
            OnUIProgressBarReset(e);
        }

        private void HandleUIProgressBarSetValue(object sender, ProgressBarSetValueEventArgs e)
        {
            OnUIProgressBarSetValue(e);
        }

        private void HandleUIResetAllStatusInfo(object sender, EventArgs e)
        {
            OnUIResetAllStatusInfo(e);
        }

        private void HandleUIStatusClearInfo(object sender, EventArgs e)
        {
            OnUIStatusClearInfo(e);
        }

        private void HandleUIStatusSetInfo(object sender, WpfStatusSetInfoEventArgs e)
        {
            OnUIStatusSetInfo(e);
        }

        /// <summary>
        ///     Préparer la zone status pour le lancement d'une action avec affichage de progression
        /// </summary>
        /// <param name="e">Informations sur le changement à considérer</param>
        protected virtual void OnUIProgressBarInitialize(ProgressBarInitializeEventArgs e)
        {
            // Progress restarts at zero with the new maximum before the bar is shown, so the bar
            // never appears with a stale value.
            if (e == null) throw new ArgumentNullException("e");

            // Modification du ViewModel
            WindowStatusBarViewModel stateBarVM = _status;
            stateBarVM.ProgressValue = 0;
            stateBarVM.ProgressMax = e.Maximum;
            stateBarVM.ProgressShow = true;
            // Status itself is the same object; this raises a change for bindings that go through
            // the Status property as a whole.
            RaisePropertyChanged("Status");
        }

        /// <summary>
        ///     Remettre à zéro la zone status pour la progression
        /// </summary>
        /// <param name="e">Informations sur le changement à considérer</param>
        protected virtual void OnUIProgressBarReset(EventArgs e)
        {
            // Modification du ViewModel
            WindowStatusBarViewModel stateBarVM = _status;
            stateBarVM.ProgressValue = 0;
            // 100 restores the status bar's default range.
            stateBarVM.ProgressMax = 100;
            stateBarVM.ProgressShow = false;
            RaisePropertyChanged("Status");
        }

        /// <summary>
        ///     Modifier la progression
        /// </summary>
        /// <param name="e">Informations sur le changement à considérer</param>
        protected virtual void OnUIProgressBarSetValue(ProgressBarSetValueEventArgs e)
        {
            if (e == null) throw new ArgumentNullException("e");

            // Modification du ViewModel

            if (!_status.ProgressShow) return;
            // Values above the maximum are dropped, leaving the last value; e.g. with ProgressMax
            // 50, a value of 60 changes nothing. Values below zero are not filtered.
            if (e.Valeur > _status.ProgressMax) return;

            // Modification Status
            _status.ProgressValue = e.Valeur;
            RaisePropertyChanged("Status");
        }

        /// <summary>
        ///     Remettre à zéro toute la zone de status
        /// </summary>
        /// <param name="e">Informations sur le changement à considérer</param>
        protected virtual void OnUIResetAllStatusInfo(EventArgs e)
        {
            // Message first, then progress; both are reset, so the order does not change the final
            // state.
            OnUIStatusClearInfo(e);
            OnUIProgressBarReset(e);
        }

        /// <summary>
        ///     Prépare le contrôle pour une opération de remise à zéro de l'emplacement de message (status)
        /// </summary>
        /// <param name="e">Informations sur le changement à considérer</param>
        protected virtual void OnUIStatusClearInfo(EventArgs e)
        {
            // Modification du ViewModel
            WindowStatusBarViewModel stateBarVM = _status;
            stateBarVM.Message = string.Empty;
            stateBarVM.MessageIcon = null;
            RaisePropertyChanged("Status");
        }

        /// <summary>
        ///     Préparer le contrôle pour une opération d'affichage d'un message d'information
        /// </summary>
        /// <param name="e">Informations sur le changement à considérer</param>
        protected virtual void OnUIStatusSetInfo(WpfStatusSetInfoEventArgs e)
        {
            if (e == null) throw new ArgumentNullException("e");

            // Modification du ViewModel
            this._status.Message = e.Message;

            // NonDefini means the caller supplied an image directly; any other value is looked up
            // in the shared Icons table, which yields null for an unknown key.
            if (e.IconIndex == IconsEnum.NonDefini)
            {
                this._status.MessageIcon = e.Image;
            }
            else
            {
                var icones = Icons.NewInstance();
                this._status.MessageIcon = icones.GetImageSource(e.IconIndex);
            }

            RaisePropertyChanged("Status");
            // The window refreshes now when the message asks for it (BaseWindow acts on RequestDoEvents).
            if (e.DoEvents) OnRequestDoEvents(EventArgs.Empty);
        }

        /// <summary>
        ///     Remettre à zéro la zone status
        /// </summary>
        protected void ResetAllStatusInfo()
        {
            OnUIResetAllStatusInfo(EventArgs.Empty);
        }

        /// <summary>
        ///     Changer le message dans la zone status
        /// </summary>
        /// <param name="iconIndex">Type d'icône à utiliser</param>
        /// <param name="texte">Texte à afficher</param>
        /// <param name="args">Valeurs à insérer dans le texte</param>
        protected void StatusSetInfo(IconsEnum iconIndex, string texte, params object[] args)
        {
            // This overload always requests DoEvents.
            OnUIStatusSetInfo(new WpfStatusSetInfoEventArgs(iconIndex, texte, true, args));
        }

        /// <summary>
        ///     Changer le message dans la zone status
        /// </summary>
        /// <param name="iconIndex">Type d'icône à utiliser</param>
        /// <param name="texte">Texte à afficher</param>
        /// <param name="bDoEvents">Faire des doEvents après l'initialisation du message</param>
        /// <param name="args">Valeurs à insérer dans le texte</param>
        protected void StatusSetInfo(IconsEnum iconIndex, string texte, bool bDoEvents, params object[] args)
        {
            OnUIStatusSetInfo(new WpfStatusSetInfoEventArgs(iconIndex, texte, bDoEvents, args));
        }

        /// <summary>
        ///     Changer le message dans la zone status
        /// </summary>
        /// <param name="image">Source de l'image à afficher</param>
        /// <param name="texte">Texte à afficher</param>
        /// <param name="args">Valeurs à insérer dans le texte</param>
        protected void StatusSetInfo(ImageSource image, string texte, params object[] args)
        {
            OnUIStatusSetInfo(new WpfStatusSetInfoEventArgs(image, texte, true, args));
        }

        /// <summary>
        ///     Changer le message dans la zone status
        /// </summary>
        /// <param name="image">Source de l'image à afficher</param>
        /// <param name="texte">Texte à afficher</param>
        /// <param name="bDoEvents">Faire des doEvents après l'initialisation du message</param>
        /// <param name="args">Valeurs à insérer dans le texte</param>
        protected void StatusSetInfo(ImageSource image, string texte, bool bDoEvents, params object[] args)
        {
            OnUIStatusSetInfo(new WpfStatusSetInfoEventArgs(image, texte, bDoEvents, args));
        }

        protected void StatusClearInfo()
        {
            OnUIStatusClearInfo(EventArgs.Empty);
        }

        /// <summary>
        ///     Préparer la zone status pour le lancement d'une action avec affichage de progression
        /// </summary>
        /// <param name="iMax">Valeur du maximum atteignable</param>
        protected void ProgressBarInitialize(int iMax)
        {
            OnUIProgressBarInitialize(new ProgressBarInitializeEventArgs(iMax));
        }

        /// <summary>
        ///     Modifier la progression
        /// </summary>
        /// <param name="iValue">valeur de la progression actuelle</param>
        protected void ProgressBarSetValue(int iValue)
        {
            OnUIProgressBarSetValue(new ProgressBarSetValueEventArgs(iValue));
        }

        /// <summary>
        ///     Remettre à zéro la zone status pour la progression
        /// </summary>
        protected void ProgressBarReset()
        {
            OnUIProgressBarReset(EventArgs.Empty);
        }

        /// <summary>
        ///     Items du menu
        /// </summary>
        public IList<MenuItemViewModel> Menu { get; }
    }
}
