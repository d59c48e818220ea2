using GallaTor.DesignPatterns.Mvvm.ViewModel;

namespace GallaTor.UI.Wpf.ViewModel
{
    /// <summary>
    ///     Vue modèle pour la gestion de classe (combobox) pour permettre de sélectioner une année
    /// </summary>
    internal class AnneeSelectorViewModel : ViewModelBase
    {
        /// <summary>
        ///     Initialise une nouvelle instance de type <see cref="AnneeSelectorViewModel" />
        /// </summary>
        public AnneeSelectorViewModel() : base(null)
        {
        }
    }
}
