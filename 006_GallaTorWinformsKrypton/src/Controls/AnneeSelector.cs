#region

using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using GallaTor.Extensions;
using GallaTor.Objets.References;
using GallaTor.UI.Specialized;
using GallaTor.Winforms.Krypton.Controls.Design;

#endregion

namespace GallaTor.Winforms.Krypton.Controls {
    /// <summary>
    ///     UserControl qui permet de saisir une année.
    /// </summary>
    [Designer(typeof(AnneeSelectorDesigner))]
    [DefaultEvent("AnneeChanged")]
    public sealed partial class AnneeSelector : KryptonUserControl {
        /// <summary>
        ///     Evènement associé au changement d'année
        /// </summary>
        [Category("Données")]
        [Description("Evènement associé au changement d'année")]
        [Browsable(true)]
        public event EventHandler AnneeChanged;

        /// <summary>
        ///     Evènement associé à la fin de l'initialisation de la liste des années
        /// </summary>
        [Category("Données")]
        [Description("Evènement associé à la fin de l'initialisation de la liste des années")]
        [Browsable(true)]
        public event EventHandler AnneesListInitialized;

        private Annee _currentAnnee;
        private bool _listeEnabled = true;
        private AnneeCollection _colAnnees;
        private bool _resizing;
        private bool _painting;
        private bool _showLabel = true;
        private string _titre = "Année";
        private ListSortDirection _anneesSortDirection = ListSortDirection.Descending;

        /// <summary>
        ///     Constructeur
        /// </summary>
        public AnneeSelector() {
            InitializeComponent();

            // The height is matched to the combo before the first layout.
            Height = cmbAnnee.Height;

            // This goes through the obsolete Enabled wrapper. ListeEnabled is the property that
            // drives the combo.
            Enabled = true;

            // The default title, label and enabled state are applied to the combo before the
            // initial resize.
            MajControl();

            OnResize(EventArgs.Empty);
        }

        /// <summary>
        /// AnneeChanged is raised only when the selected model differs from the previous one under
        /// Annee's != operator. Reselecting an equal year raises nothing.
        /// </summary>
        private void OnAnneeChanged(EventArgs e) {
            Annee LastAnnee = _currentAnnee;
            _currentAnnee = cmbAnnee.GiveSelectedModel<Annee>();
            if (LastAnnee != _currentAnnee) {
                AnneeChanged?.Invoke(this    , e);
            }
        }

        /// <summary>
        /// After every list initialization AnneeChanged is raised with no comparison, so handlers
        /// run even when the selected year is unchanged, followed by AnneesListInitialized.
        /// </summary>
        private void OnAnneesListInitialized(EventArgs e) {
            AnneeChanged?.Invoke(this,e);
            AnneesListInitialized?.Invoke(this,e);
        }

        /// <inheritdoc />
        public new void Focus() {
            cmbAnnee.Focus();
        }

        /// <summary>
        /// Painting measures a sample text and locks the combo width to that width plus 25 pixels.
        /// The flags stop a nested paint or a paint during a resize from measuring again.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e) {
            if (_painting || _resizing) {
                return;
            }

            _painting = true;
            base.OnPaint(e);

            SizeF? LargeurTexte = e?.Graphics.MeasureString(WelveLor_Controls.AnneeSelector_OnPaint_SampleText, Font);
            if (LargeurTexte.HasValue) {
                int IWidth = (int) LargeurTexte.Value.Width + 25;
                cmbAnnee.LockComboSize(IWidth, IWidth);
            }

            // _resizing was already checked at entry, so this resize always runs unless a handler
            // set the flag during base painting.
            if (!_resizing) {
                OnResize(EventArgs.Empty);
            }

            _painting = false;
        }

        /// <summary>
        /// The control always takes the combo's height and minimum width. Host sizes and size
        /// limits are overridden each time.
        /// </summary>
        protected override void OnResize(EventArgs e) {
            if (_resizing) {
                return;
            }

            // The limits are cleared through base because the public MinimumSize and MaximumSize
            // here are read-only.
            if (MinimumSize != Size.Empty) {
                base.MinimumSize = Size.Empty;
            }
            if (MaximumSize != Size.Empty) {
                base.MaximumSize = Size.Empty;
            }
            if (Height != cmbAnnee.Height) {
                Height = cmbAnnee.Height;
            }

            if(cmbAnnee.MinimumWidth!=Width)
            {
                // Setting Width raises OnResize again, and the flag makes that nested call return
                // at once.
                _resizing = true;
                Width = cmbAnnee.MinimumWidth;
                _resizing=false;
            }

            base.OnResize(e);
        }

        /// <summary>
        ///     True si l'état Enable du contrôle est actif sinon False
        /// </summary>
        [Obsolete("Utiliser ListeEnabled à la place de Enabled.")]
        public new bool Enabled {
            get => base.Enabled;
            set => base.Enabled = value;
        }

        /// <summary>
        ///     True si l'état Enable du contrôle est actif sinon False
        /// </summary>
        [Category("Apparence")]
        [DefaultValue(true)]
        [Browsable(true)]
        [Bindable(true)]
        public bool ListeEnabled {
            get => _listeEnabled;
            set {
                _listeEnabled = value;
                MajControl();
            }
        }

        /// <summary>
        ///     Gets or sets a value indicating whether the label is shown.
        /// </summary>
        [Category("Apparence")]
        [DefaultValue(true)]
        [Browsable(true)]
        [Bindable(true)]
        public bool ShowLabel {
            get => _showLabel;
            set {
                _showLabel = value;
                MajControl();
            }
        }

        /// <summary>
        ///     Gets or sets the Titre.
        /// </summary>
        [Category("Apparence")]
        [DefaultValue("Année")]
        [Browsable(true)]
        [Bindable(true)]
        public string Titre {
            get => _titre;
            set {
                _titre = value;
                MajControl();
            }
        }

        /// <summary>
        ///     Gets or sets the back style type.
        /// </summary>
        [Category("Apparence")]
        [DefaultValue(Winforms.Krypton.Controls.BackStyleType.Form)]
        [Browsable(true)]
        [Bindable(true)]
        public new BackStyleType BackStyleType {
            get => base.BackStyleType;
            set {
                base.BackStyleType = value;
                MajControl();
            }
        }

        /// <summary>
        ///     Gets the minimum size.
        /// </summary>
        [Browsable(false)]
        [Bindable(false)]
        public new Size MinimumSize => base.MinimumSize;

        /// <summary>
        ///     Gets the maximum size.
        /// </summary>
        [Browsable(false)]
        [Bindable(false)]
        public new Size MaximumSize => base.MaximumSize;

        /// <summary>
        /// Direction de tri des années dans la liste de choix.
        /// </summary>
        [Category("Données")]
        [Browsable(true)]
        [Bindable(true)]
        [DefaultValue(ListSortDirection.Descending)]
        public ListSortDirection AnneesSortDirection {
            // Setting the direction reloads the current list in the new order. Before any fill the
            // stored list is null, so the list is cleared instead.
            get => _anneesSortDirection;
            set {
                _anneesSortDirection = value;
                LoadAnnees(_colAnnees);
            }
        }

        /// <summary>
        ///     Année sélectionnée.
        /// </summary>
        [Category("Données")]
        [Browsable(false)]
        [Bindable(true)]
        [DefaultValue(typeof(Annee), null)]
        public Annee Annee {
            get => _currentAnnee;
            // A null value is ignored, and the current selection stays. A year absent from the
            // list is still passed to the combo by its number.
            set {
                if (value == null) {
                    return;
                }

                cmbAnnee.SelectedValue = value.AnneeNumber;

                // The event only fires if the combo selection actually moved to a different model.
                OnAnneeChanged(EventArgs.Empty);
            }
        }

        /// <summary>
        ///     Efface la liste des années.
        /// </summary>
        public void ClearAnnees() {
            LoadAnnees(null);
        }

        /// <summary>
        ///     Rempli la liste déroulante jusqu'à l'année de référence soit l'année courante.
        /// </summary>
        /// <exception cref="ArgumentOutOfRangeException">
        ///     Id année démarrage hors pèriode entre Année de début et Année
        ///     courante.
        /// </exception>
        public void FillAnnees(int anneeDebut) {
            FillAnnees(anneeDebut,false);
        }

        /// <summary>
        ///     Rempli la liste déroulante jusqu'à l'année de référence soit l'année courante.
        /// </summary>
        /// <exception cref="ArgumentOutOfRangeException">
        ///     Id année démarrage hors pèriode entre Année de début et Année
        ///     courante.
        /// </exception>
        public void FillAnnees(int anneeDebut, bool withSpecialAllAnnee) {
            const int REF_YEAR = 100;
            // The start year must lie in 100 to the current year, inclusive. For example, 99 or
            // next year throws. The message is formatted with the current year.
            if (anneeDebut < REF_YEAR || anneeDebut > DateTime.Now.Year) {
                throw new ArgumentOutOfRangeException(WelveLor_Controls.AnneeSelector_FillAnnees_ArgumentOutOfRangeException
                    .ToFormatInvariant(DateTime.Now.Year));
            }

            AnneeCollection Annees = Annee.GetAnnees(anneeDebut);
            // The "all years" entry is appended here. The sort in LoadAnnees decides where it
            // appears.
            if (withSpecialAllAnnee) {
                Annees.Add(Annee.SpecialAllAnnee);
            }

            LoadAnnees(Annees);
        }

        /// <summary>
        ///     Rempli la liste déroulante de l'année de début à l'année de fin.
        /// </summary>
        /// <param name="anneeDebut">Année de début</param>
        /// <param name="anneeFin">Année de fin</param>
        public void FillAnnees(int anneeDebut, int anneeFin) {
            FillAnnees(anneeDebut,anneeFin,false);
        }

        /// <summary>
        ///     Rempli la liste déroulante de l'année de début à l'année de fin.
        /// </summary>
        /// <param name="anneeDebut">Année de début</param>
        /// <param name="anneeFin">Année de fin</param>
        /// <param name="withSpecialAllAnnee">True pour ajouter l'année spéciale regroupant toutes les années</param>
        public void FillAnnees(int anneeDebut, int anneeFin, bool withSpecialAllAnnee) {
            // Both bounds must lie in 100 to 9999, inclusive.
            const int MIN_YEAR = 100, MAX_YEAR = 9999;
            // The order check runs before the range checks. Equal start and end years are allowed
            // and give a single year.
            if (anneeDebut > anneeFin) {
                throw new ArgumentOutOfRangeException(WelveLor_Controls.AnneeSelector_FillAnnees_ArgumentOutOfRangeException_DebutSuperieurFin);
            }

            if (anneeDebut < MIN_YEAR || anneeDebut > MAX_YEAR) {
                throw new ArgumentOutOfRangeException(WelveLor_Controls.AnneeSelector_FillAnnees_ArgumentOutOfRangeException_Debut);
            }

            if (anneeFin < MIN_YEAR || anneeFin > MAX_YEAR) {
                throw new ArgumentOutOfRangeException(WelveLor_Controls.AnneeSelector_FillAnnees_ArgumentOutOfRangeException_Fin);
            }

            AnneeCollection Annees = Annee.GetAnnees(anneeDebut, anneeFin);
            if (withSpecialAllAnnee) {
                Annees.Add(Annee.SpecialAllAnnee);
            }

            LoadAnnees(Annees);
        }

        /// <summary>
        /// Rempli la liste des années avec une collection d'année non vide.
        /// </summary>
        /// <param name="annees">Années à afficher</param>
        public void FillAnnees(AnneeCollection annees) {
            // Unlike ClearAnnees, a null collection here is rejected. An empty collection is
            // accepted and gives an empty list.
            if (annees == null) {
                throw new ArgumentNullException(nameof(annees));
            }

            LoadAnnees(annees);
        }
        
        /// <summary>
        /// Chargement interne des valeurs dans la liste.
        /// </summary>
        /// <param name="annees">Années à charger, ou null pour vider la liste</param>
        private void LoadAnnees(AnneeCollection annees) {
            if (annees == null) {
                // A null input stores an empty collection rather than null, so later reloads from
                // the sort direction keep working on an empty list.
                _colAnnees = AnneeCollection.NewInstance();
                cmbAnnee.Initialize(new IntegerComboItemCollection());
            } else {
                // The caller's collection is copied into a new sorted collection, so later changes
                // to the caller's collection do not reach the list.
                _colAnnees = _anneesSortDirection == ListSortDirection.Ascending
                    ? AnneeCollection.NewInstance(annees.OrderBy(an => an.AnneeNumber))
                    : AnneeCollection.NewInstance(annees.OrderByDescending(an => an.AnneeNumber));


                IntegerComboItemCollection cbiList = new IntegerComboItemCollection();
                foreach (Annee an in _colAnnees) {
                    cbiList.Add(an.AnneeNumber, an.Notation4Chiffres, an);
                }

                Annee currentAnnee = new Annee(DateTime.Now);

                // Preselection priority: the "all years" entry first, then the current year, and
                // otherwise no explicit initial value. A list that holds both years preselects
                // "all years".
                if (_colAnnees.Contains(Annee.SpecialAllAnnee)) {
                    cmbAnnee.Initialize(cbiList,Annee.SpecialAllAnnee.AnneeNumber);
                } else if (_colAnnees.Contains(currentAnnee)) {
                    cmbAnnee.Initialize(cbiList,currentAnnee.AnneeNumber);
                } else {
                    cmbAnnee.Initialize(cbiList);
                }
            }

            // The title, label and enabled state are pushed again after each load so the size
            // matches the reloaded combo.
            MajControl();
        }

        public void SelectFirstItem() {
            cmbAnnee.SelectFirstItem();
        }

        private void MajControl() {
            cmbAnnee.ShowLabel = _showLabel;
            cmbAnnee.Titre = _titre;
            cmbAnnee.ListeEnabled = _listeEnabled;
            cmbAnnee.BackStyleType=BackStyleType;
            // A change of label or title can change the combo's minimum width, so the size is
            // recalculated.
            OnResize(EventArgs.Empty);
        }

        private void CmbAnnee_ValueChanged(object sender, EventArgs e) {
            OnAnneeChanged(EventArgs.Empty);
        }

        private void CmbAnnee_ItemsListInitialized(object sender, EventArgs e) {
            OnAnneesListInitialized(EventArgs.Empty);
        }
    }
}
