using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;

namespace GallaTor.UI.Wpf.Controls
{
    /// <summary>
    /// Logique d'interaction pour MultiSelect.xaml
    /// </summary>
    public partial class MultiSelect : UserControl
    {
        #region Constructeur

        /// <summary>
        /// Until LinkedElementsCount is first assigned, both buttons keep their default enabled
        /// state. The state is only recomputed in that setter.
        /// </summary>
        public MultiSelect()
        {
            InitializeComponent();
        }

        #endregion

        #region Propriétés

        #region LinkedElementsCount

        /// <summary>
        /// Nombre d'éléments dans le contrôle lié au boutons
        /// </summary>
        [DefaultValue(0)]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.Category("Données")]
        [Bindable(true)]
        public int LinkedElementsCount
        {
            get
            {
                return _linkedElementsCount;
            }
            // Every assignment re-evaluates the buttons, even when the count has not changed.
            set
            {
                _linkedElementsCount = value;

                MajControl();
            }
        }

        private int _linkedElementsCount;

        /// <summary>
        /// Méthode permettant de mettre à jour l'activation ou non du bouton en fonction du nombre d'éléments du contrôle lié
        /// </summary>
        private void MajControl()
        {
            //Si au moins un élement dans le contrôle est sélectionné alors
            if (_linkedElementsCount > 0)
            {
                //On rend disponible l'action de désélection de tous
                BtnSelectNone.IsEnabled = true;
                // Both buttons follow the same rule: enabled for a count of 1 or more, disabled
                // for 0 or any negative value.
                BtnSelectAll.IsEnabled = true;
            }
            else
            {
                //Désactiver les actions de sélection
                BtnSelectNone.IsEnabled = false;
                BtnSelectAll.IsEnabled = false;
            }
        }

        #endregion

        #endregion

        #region Evènements

        #region SelectNone

        /// <summary>
        /// Evènement de sélection de aucun élément de la liste
        /// </summary>
        public event EventHandler SelectNone;

        /// <summary>
        /// Copying the delegate first means that if the last subscriber is removed between the
        /// check and the call, no NullReferenceException is thrown.
        /// </summary>
        private void OnSelectNone(EventArgs e)
        {
            //Variable locale partagée pour être thread safe
            EventHandler handler = SelectNone;

            //Tester que le conteneur de l'évènement n'est pas null
            handler?.Invoke(this,
                            e);
        }

        #endregion

        #region SelectAll

        /// <summary>
        /// Evènement de sélection de tous les éléments de la liste
        /// </summary>
        public event EventHandler SelectAll;

        private void OnSelectAll(EventArgs e)
        {
            //Variable locale partagée pour être thread safe
            EventHandler handler = SelectAll;

            //Tester que le conteneur de l'évènement n'est pas null
            handler?.Invoke(this,
                            e);
        }

        #endregion

        #endregion

        #region Actions

        /// <summary>
        /// Clic sur le bouton de désélection de tous lors du clic sur le contrôle de boutons
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void BtnSelectNone_Click(object sender,
                                         RoutedEventArgs e)
        {
            //Evènement de désélection de tous
            OnSelectNone(EventArgs.Empty);
        }

        /// <summary>
        /// Clic sur le bouton de sélection de tous lors du clic sur le contrôle de boutons
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void BtnSelectAll_Click(object sender,
                                        RoutedEventArgs e)
        {
            //Evènement de sélection de tous
            OnSelectAll(EventArgs.Empty);
        }

        #endregion
    }
}
