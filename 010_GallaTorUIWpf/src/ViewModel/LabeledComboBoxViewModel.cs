using System.Collections;
using GallaTor.DesignPatterns.Mvvm.ViewModel;

namespace GallaTor.UI.Wpf.ViewModel
{
    ///     <summary>
    ///         Vue modèle permettant de gérer une ligne de saisie avec un label et une liste déroulante
    ///     </summary>
    public class LabeledComboBoxViewModel : ViewModelBase
    {
        /// <summary>
        ///     valeur du label associé
        /// </summary>
        private string _labelText;

        /// <summary>
        ///     Valeur du membre de <see cref="ItemsSource" /> à utiliser pour affichage
        /// </summary>
        private string _displayMemberPath;

        /// <summary>
        ///     Valeur du membre de <see cref="ItemsSource" /> à utiliser comme valeur
        /// </summary>
        private string _selectedValuePath;

        /// <summary>
        ///     Valeur sélectionnée
        /// </summary>
        private object _selectedValue;

        /// <summary>
        ///     Valeur indiquant si on doit montrer le libellé
        /// </summary>
        private bool _showLabel = true;

        /// <summary>
        ///     Valeur indiquant si la liste est activée
        /// </summary>
        private bool _listEnabled = true;

        /// <summary>
        ///     Initialise une nouvelle instance de type <see cref="LabeledComboBoxViewModel" />
        /// </summary>
        public LabeledComboBoxViewModel() : base(null)
        {
        }

        /// <summary>
        ///     Initialise une nouvelle instance de type <see cref="LabeledComboBoxViewModel" />
        /// </summary>
        public LabeledComboBoxViewModel(System.Collections.ICollection itemsSource) :base(null)
        {
            // ItemsSource is get-only and set only here, so the parameterless constructor leaves
            // it null and IsEnabled then stays false.
            this.ItemsSource = itemsSource;
        }

        /// <summary>
        ///     Libellé associé à la zone
        /// </summary>
        public string LabelText
        {
            get => this._labelText;

            set
            {
                // Equals(object, object) handles a null on either side, so setting null twice
                // raises nothing.
                if (!Equals(value, this._labelText))
                {
                    this._labelText = value;
                    RaisePropertyChanged(nameof(LabelText));
                }
            }
        }

        /// <summary>
        ///     Valeur indiquant si on doit afficher le libellé
        /// </summary>
        public bool ShowLabel
        {
            get => this._showLabel;

            set
            {
                if (!Equals(value, this._showLabel))
                {
                    this._showLabel = value;
                    RaisePropertyChanged(nameof(ShowLabel));
                }
            }
        }

        /// <summary>
        ///     Liste des valeurs possibles
        /// </summary>
        public ICollection ItemsSource {
            // No change notification exists for this property; adding or removing items in the
            // collection does not refresh IsEnabled by itself.
            get;
        }

        /// <summary>
        ///     Valeur du membre à utiliser pour l'affichage
        /// </summary>
        public string DisplayMemberPath
        {
            get => this._displayMemberPath;

            set
            {
                if (!Equals(value, this._displayMemberPath))
                {
                    this._displayMemberPath = value;
                    RaisePropertyChanged(nameof(DisplayMemberPath));
                }
            }
        }

        /// <summary>
        ///     Membre de la valeur à utiliser comme valeur sélectionnée
        /// </summary>
        public string SelectedValuePath
        {
            get => this._selectedValuePath;

            set
            {
                if (!Equals(value, this._selectedValuePath))
                {
                    this._selectedValuePath = value;
                    RaisePropertyChanged(nameof(SelectedValuePath));
                }
            }
        }

        /// <summary>
        ///     Vrai si la zone de liste est activée, sinon faux
        /// </summary>
        /// <remarks>
        ///     Cette propriété est différente et indépendante de la propriété <see cref="IsEnabled"/> qui 
        ///     ne prend cette valeur qu'en combinaison avec le nombre d'éléments dans la liste des éléments
        ///     de liste
        /// </remarks>
        public bool ListEnabled
        {
            // This is only the user switch; bind to IsEnabled to get the effective state.
            get => this._listEnabled;

            set
            {
                if (!Equals(value, this._listEnabled))
                {
                    this._listEnabled = value;
                    RaisePropertyChanged(nameof(ListEnabled));
                    // IsEnabled depends on this field, so its change is announced as well; without
                    // it the bound control would keep the old enabled state.
                    RaisePropertyChanged(nameof(IsEnabled));
                }
            }
        }

        /// <summary>
        ///     Etat permettant de savoir si la liste est activée ou pas
        /// </summary>
        /// <remarks>
        ///     Il y a deux conditions pour l'activation de la liste déroulante
        ///     <list type="number">
        ///         <item>La activation doit être à <c>vrai</c>,</item>
        ///         <item>La liste doit posséder plus d'un élément pour:
        ///             <list type="bullet">
        ///                 <item>Plus d'un choix possible</item>
        ///                 <item>Pouvoir changer la sélection (évènment <see cref="System.Windows.Controls.Primitives.Selector.SelectionChanged"/>) et
        ///                       par la même déclencher l'action qui doit se faire lors de cet évènement</item>
        ///             </list>
        ///         </item>
        ///     </list>
        /// </remarks>
        public bool IsEnabled => ItemsSource != null && ItemsSource.Count > 1 && _listEnabled;

        /// <summary>
        ///     Valeur actuellement sélectionnée
        /// </summary>
        public object SelectedValue
        {
            get => this._selectedValue;

            set
            {
                // Equals uses the values' own equality, so a boxed value equal to the current one
                // (e.g. two boxed 5) raises no change.
                if (!Equals(value, this._selectedValue))
                {
                    this._selectedValue = value;
                    RaisePropertyChanged(nameof(SelectedValue));
                }
            }
        }
    }
}
