using GallaTor.DesignPatterns.Mvvm.ViewModel;

namespace GallaTor.UI.Wpf.ViewModel.Framework
{
    /// <inheritdoc />
    public abstract class FrameworkViewModel : ViewModelBase
    {
        /// <inheritdoc />
        /// <summary>
        ///     Initialise une nouvelle instance de type <see cref="FrameworkViewModel" />
        /// </summary>
        protected FrameworkViewModel() : base(null)
        {
        }
    }
}
