/*
 * Bindable state of a window status bar: a message with its icon, a progress indicator with value
 * and maximum, a right-hand message and overall visibility. Setters skip unchanged values and
 * otherwise raise PropertyChanged. The window view model drives these properties to initialize,
 * advance and reset progress.
 */
using System.Windows.Media;
using GallaTor.DesignPatterns.Mvvm.ViewModel;

namespace GallaTor.UI.Wpf.ViewModel
{
    public sealed class WindowStatusBarViewModel : ViewModelBase
    {
        private ImageSource _messageIcon;
        private string        _message = "N/A";
        /// <summary>
        /// Progress starts hidden at 0 out of 100, the same values the window view model restores
        /// on a progress reset.
        /// </summary>
        private bool          _progressShow;
        private int           _progressValue;
        private int           _progressMax = 100;
        private string        _rightMessage = "N/A";
        private bool          _show = true;

        public WindowStatusBarViewModel() : base(null)
        {
        }

        public bool Show
        {
            get => this._show;

            set
            {
                if (value == this._show) return;
                this._show = value;
                RaisePropertyChanged(nameof(Show));
            }
        }

        public string Message
        {
            get => this._message;

            set
            {
                if (value == this._message) return;
                this._message = value;
                RaisePropertyChanged(nameof(Message));
            }
        }

        public ImageSource MessageIcon
        {
            get => this._messageIcon;

            set
            {
                // A null icon always raises PropertyChanged, even when no icon is set; clearing
                // the status assigns null here.
                if (value != null && value.Equals(this._messageIcon)) return;
                this._messageIcon = value;
                RaisePropertyChanged(nameof(MessageIcon));
            }
        }

        public bool ProgressShow
        {
            get => this._progressShow;

            set
            {
                if (value == this._progressShow) return;
                this._progressShow = value;
                RaisePropertyChanged(nameof(ProgressShow));
            }
        }

        public int ProgressValue
        {
            get => this._progressValue;

            set
            {
                // No range check is made here; values above ProgressMax are filtered out by the
                // window view model before they reach this setter.
                if (value == this._progressValue) return;
                this._progressValue = value;
                RaisePropertyChanged(nameof(ProgressValue));
            }
        }

        public int ProgressMax
        {
            get => this._progressMax;

            set
            {
                // A zero or negative maximum is accepted as given.
                if (value == this._progressMax) return;
                this._progressMax = value;
                RaisePropertyChanged(nameof(ProgressMax));
            }
        }

        public string RightMessage
        {
            get => this._rightMessage;

            set
            {
                if (value == this._rightMessage) return;
                this._rightMessage = value;
                RaisePropertyChanged(nameof(RightMessage));
            }
        }
    }
}
