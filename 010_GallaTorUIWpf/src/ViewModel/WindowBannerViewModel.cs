/*
 * Bindable settings for a window banner: visibility, title, description, an image with maximum
 * size, a background, and the brush and thickness of a separator line. Each setter returns early
 * when the value is unchanged, and otherwise stores it and raises PropertyChanged for that
 * property.
 */
using System.Windows.Media;
using GallaTor.DesignPatterns.Mvvm.ViewModel;

namespace GallaTor.UI.Wpf.ViewModel
{
    public sealed class WindowBannerViewModel : ViewModelBase
    {
        private ImageSource _image;
        private Brush _background;
        private bool _show = true;
        /// <summary>
        /// Title and description show "N/A" until they are set.
        /// </summary>
        private string _titre = "N/A";
        private string _description = "N/A";
        /// <summary>
        /// Positive infinity is the default, so the image size has no upper bound.
        /// </summary>
        private double _imageMaxWidth = double.PositiveInfinity;
        private double _imageMaxHeight = double.PositiveInfinity;
        /// <summary>
        /// The separator line defaults to a black brush, 2 units thick; _background has no default
        /// and stays null.
        /// </summary>
        private Brush _lineBrush = Brushes.Black;
        private double _lineThickness = 2;

        public WindowBannerViewModel() : base(null)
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

        public string Titre
        {
            get => this._titre;

            set
            {
                if (value == this._titre) return;
                this._titre = value;
                RaisePropertyChanged(nameof(Titre));
            }
        }

        public string Description
        {
            get => this._description;

            set
            {
                if (value == this._description) return;
                this._description = value;
                RaisePropertyChanged(nameof(Description));
            }
        }

        public ImageSource Image
        {
            get => this._image;

            set
            {
                // The early return needs a non-null value equal to the current one. Assigning null
                // therefore always stores null and raises PropertyChanged, even when the image is
                // already null; the brush setters below follow the same pattern.
                if (value != null && value.Equals(this._image)) return;
                this._image = value;
                RaisePropertyChanged(nameof(Image));
            }
        }

        public double ImageMaxWidth
        {
            get => this._imageMaxWidth;

            set
            {
                // Plain double equality is used, so NaN never matches the stored value and always
                // raises PropertyChanged, while infinity equals infinity.
                if (value == this._imageMaxWidth) return;
                this._imageMaxWidth = value;
                RaisePropertyChanged(nameof(ImageMaxWidth));
            }
        }

        public double ImageMaxHeight
        {
            get => this._imageMaxHeight;

            set
            {
                if (value == this._imageMaxHeight) return;
                this._imageMaxHeight = value;
                RaisePropertyChanged(nameof(ImageMaxHeight));
            }
        }

        public Brush Background
        {
            get => this._background;

            set
            {
                if (value != null && value.Equals(this._background)) return;
                this._background = value;
                RaisePropertyChanged(nameof(Background));
            }
        }

        public Brush LineBrush
        {
            get => this._lineBrush;

            set
            {
                if (value != null && value.Equals(this._lineBrush)) return;
                this._lineBrush = value;
                RaisePropertyChanged(nameof(LineBrush));
            }
        }

        public double LineThickness
        {
            get => this._lineThickness;

            set
            {
                // Like the other doubles, any new thickness, including zero or a negative value,
                // is accepted without a range check.
                if (value == this._lineThickness) return;
                this._lineThickness = value;
                RaisePropertyChanged(nameof(LineThickness));
            }
        }
    }
}
