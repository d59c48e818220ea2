namespace GallaTor.Winforms.Krypton.Controls
{
    using GallaTor.Extensions;
    using GallaTor.UI.Core;
    using ComponentFactory.Krypton.Toolkit;
    using System;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Diagnostics.CodeAnalysis;
    using System.Drawing;
    using System.Globalization;
    using System.Windows.Forms;

    /// <summary>
    /// TextBox restreinte à un nombre décimal
    /// </summary>
    [Designer(typeof(Design.DecimalTextBoxDesigner))]
    [DefaultBindingProperty(nameof(DecimalTextBox.Value))]
    [DefaultEvent(nameof(DecimalTextBox.ValueChanged))]
    public class DecimalTextBox : KryptonUserControl
    {
        #region Champs

        private decimal _valeur;
        private decimal _valeurMin;
        private decimal _valeurMax;
        private bool _showZero;
        private int _nbMaxDecimales;
        private Color _contentBackColor;
        private Color _foreColor;
        private Color _errorContentBackColor;
        private Color _errorForeColor;
        private HorizontalAlignment _textAlign;
        /// <summary>
        /// This is true while the control itself writes innerTextBox.Text. TextChanged and
        /// OnValidating then ignore the events that follow instead of re-parsing text the control
        /// produced.
        /// </summary>
        private bool _isUpdatingText;
        /// <summary>
        /// This drives the error colours in MajControl. Failed checks clear it, and only
        /// OnValidated sets it back.
        /// </summary>
        private bool _isTextValid;
        private IContainer components;
        private KryptonTextBox innerTextBox;

        #endregion Champs

        /// <summary>
        ///
        /// </summary>
        public DecimalTextBox() : base()
        {
            InitializeComponent();

            innerTextBox.TextAlign = HorizontalAlignment.Center;
            _valeur = default;
            // These three all-ones words with scale 0 build decimal.MinValue and MaxValue
            // (±79228162514264337593543950335), so by default any decimal is within range.
            _valeurMin = new decimal(-1, -1, -1, isNegative: true, 0);
            _valeurMax = new decimal(-1, -1, -1, isNegative: false, 0);
            // A negative count means no limit on decimal places; the decimal-place checks run only
            // when it is 0 or more.
            _nbMaxDecimales = -1;
            _textAlign = HorizontalAlignment.Center;
            // The normal colours are taken from the inner box's current state, so the valid look
            // restores what the Krypton palette gave it.
            _contentBackColor = innerTextBox.StateCommon.Back.Color1;
            _foreColor = innerTextBox.StateCommon.Content.Color1;
            _errorContentBackColor = Color.FromKnownColor(KnownColor.LightSalmon);
            _errorForeColor = Color.FromKnownColor(KnownColor.Red);
            _isTextValid = true;
            // Colours and alignment are applied once before any value is set.
            MajControl();
        }

        /// <summary>
        /// Survenue lors d'une erreur de saisie
        /// </summary>
        [field: NonSerialized()]
        public event EventHandler<ValidationErrorEventArgs> ValidationError;

        /// <summary>
        /// Envoyer le statut Validation Error
        /// </summary>
        /// <param name="e"></param>
        protected virtual void OnValidationError(ValidationErrorEventArgs e)
        {
            // The flag is set and colours applied before handlers run, so subscribers already see
            // the error look.
            _isTextValid = false;
            MajControl();

            ValidationError?.Invoke(this, e);
        }

        /// <summary>
        /// Survenue lors d'un changement de valeur
        /// </summary>
        [field: NonSerialized()]
        [SuppressMessage(
            "Reliability",
            "CA2000:RetVal du paramètre crées et pas détruits",
            Justification = "Teste"
        )]
        public event EventHandler ValueChanged;

        /// <summary>
        /// Envoyer l'evennement ValueChanged et mettre à jour les Bindings concernés.
        /// </summary>
        /// <param name="e"></param>
        protected virtual void OnValueChanged(EventArgs e)
        {
            // Update Bindings
            foreach (Binding bind in DataBindings)
            {
                // Only bindings on Value in OnPropertyChanged mode are pushed here. OnValidation
                // bindings are written in OnValidated instead.
                if (((bind.PropertyName ?? "") == nameof(Value)) &&
                    (bind.DataSourceUpdateMode == DataSourceUpdateMode.OnPropertyChanged))
                {
                    bind.WriteValue();
                }
            }

            // Raise event
            ValueChanged?.Invoke(this, e);
        }

        #region Interne aux content du controle

        /// <summary>
        /// Le contenu du controle
        /// </summary>
        public string Text => innerTextBox.Text;

        /// <summary>
        /// error: true turns any use of Enabled into a compile error. TextEnabled disables only the
        /// inner box and leaves the user control itself enabled.
        /// </summary>
        [Obsolete("Utiliser TextEnabled à la place de Enabled.", error: true)]
        public new bool Enabled
        {
            get => base.Enabled;
            set => base.Enabled = value;
        }

        /// <summary>
        /// Contrôle si la zone de texte est active. Utiliser pour gérer leins/griser le controle.
        /// </summary>
        [Browsable(true)]
        [Category("Apparence")]
        [DefaultValue(true)]
        [Bindable(true)]
        public bool TextEnabled
        {
            get => innerTextBox.Enabled;
            set => innerTextBox.Enabled = value;
        }

        /// <summary>
        /// Contrôle si la zone de texte est en lecture seule
        /// </summary>
        [Browsable(true)]
        [Category("Apparence")]
        [DefaultValue(false)]
        [Bindable(true)]
        public bool ReadOnly
        {
            get => innerTextBox.ReadOnly;
            set => innerTextBox.ReadOnly = value;
        }

        /// <summary>
        /// Controler l'alignement du text dans le controle
        /// </summary>
        [Browsable(true)]
        [Category("Apparence")]
        [DefaultValue(typeof(HorizontalAlignment), "Center")]
        [Bindable(true)]
        public HorizontalAlignment TextAlign
        {
            get => _textAlign;
            set
            {
                _textAlign = value;
                MajControl();
            }
        }

        [Browsable(true)]
        [Category("Apparence")]
        [Bindable(true)]
        [SuppressMessage(
            "Reliability",
            "CA2000:Dispose objects before losing scope",
            Justification = "<En attente>"
        )]
        public Color ContentBackColor
        {
            get => _contentBackColor;
            set
            {
                _contentBackColor = value;
                MajControl();
            }
        }

        [Browsable(true)]
        [Category("Apparence")]
        [Bindable(true)]
        public Color TextColor
        {
            get => _foreColor;
            set
            {
                _foreColor = value;
                MajControl();
            }
        }

        [Browsable(true)]
        [Category("Apparence")]
        [Bindable(true)]
        [SuppressMessage(
            "Reliability",
            "CA2000:Dispose objects before losing scope",
            Justification = "<En attente>"
        )]
        public Color ErrorContentBackColor
        {
            get => _errorContentBackColor;
            set
            {
                _errorContentBackColor = value;
                MajControl();
            }
        }

        [Browsable(true)]
        [Category("Apparence")]
        [Bindable(true)]
        public Color ErrorTextColor
        {
            get => _errorForeColor;
            set
            {
                _errorForeColor = value;
                MajControl();
            }
        }

        #endregion Interne aux content du controle

        #region Interne à la valeur du decimales

        /// <summary>
        /// La valeur dans le controle
        /// </summary>
        [Browsable(true)]
        [Category("Gestion du nombre décimal")]
        [Bindable(true)]
        [DefaultValue(0)]
        public decimal Value
        {
            get => _valeur;
            // Setting Value from code takes the property path: an out-of-range value is still
            // stored, and only the error colours show it.
            set => UpdateNombre(value, true);
        }

        /// <summary>
        /// Valeur minimale attendue
        /// </summary>
        [Browsable(true)]
        [Category("Gestion du nombre décimal")]
        [DefaultValue(-2147483648)]
        [Bindable(true)]
        public decimal MinimumValue
        {
            get => _valeurMin;
            set
            {
                _valeurMin = value;
                // Changing a bound re-checks the current value against it. An error flag that is
                // already set stays set.
                UpdateNombre(_valeur, true);
            }
        }

        /// <summary>
        /// Valeur maximale attendue
        /// </summary>
        [Browsable(true)]
        [Category("Gestion du nombre décimal")]
        [DefaultValue(-2147483648)]
        [Bindable(true)]
        public decimal MaximumValue
        {
            get => _valeurMax;
            set
            {
                _valeurMax = value;
                UpdateNombre(_valeur, true);
            }
        }

        /// <summary>
        /// Nombre maximal de décimales attendu
        /// </summary>
        [Browsable(true)]
        [Category("Gestion du nombre décimal")]
        [DefaultValue(typeof(int), "-1")]
        [Bindable(true)]
        public int MaximumDecimales
        {
            get => _nbMaxDecimales;
            set
            {
                _nbMaxDecimales = value;
                UpdateNombre(_valeur, true);
            }
        }

        /// <summary>
        /// Choix de l'affichage des zéro
        /// </summary>
        [Browsable(true)]
        [Category("Gestion du nombre décimal")]
        [DefaultValue(false)]
        public bool ShowZero
        {
            get => _showZero;
            set
            {
                _showZero = value;
                // ShowZero only changes how the text is rendered. It does not re-run the range or
                // decimal checks.
                UpdateNombre(_valeur);
            }
        }

        /// <summary>
        /// Longueur maximale du texte
        /// </summary>
        [Browsable(true)]
        [Category("Gestion du nombre décimal")]
        [DefaultValue(typeof(int), "-1")]
        public int MaxLength
        {
            // 32767 is the TextBox default and is reported as -1, so the two values cannot be told
            // apart. Setting any negative value restores 32767.
            get => innerTextBox.MaxLength != 32767 ? innerTextBox.MaxLength : -1;
            set
            {
                innerTextBox.MaxLength = value < 0 ? 32767 : value;
                UpdateNombre(_valeur);
            }
        }

        #endregion Interne à la valeur du decimales

        #region Evennements du base

        /// <summary>
        /// Etre sûr de garder la hauteur du controle
        /// </summary>
        /// <param name="e"></param>
        protected override void OnResize(EventArgs e)
        {
            // The height always follows the inner text box, so the control stays exactly one text
            // line tall. The inner box's Resize also routes here.
            if (Height != innerTextBox.Height)
            {
                Height = innerTextBox.Height;
            }

            base.OnResize(e);
        }

        /// <summary>
        /// Déplacement du controle
        /// </summary>
        /// <param name="e"></param>
        protected override void OnMove(EventArgs e)
        {
            base.OnMove(e);
        }

        #endregion Evennements du base

        #region Evennements en direct de l'utilisateur (controles)

        /// <summary>
        /// Lancement de la validation
        /// </summary>
        /// <param name="e"></param>
        [SuppressMessage(
            "Reliability",
            "CA2000:Dispose objects before losing scope",
            Justification = "<En attente>"
        )]
        protected override void OnValidating(CancelEventArgs e)
        {
            if (e is null)
            {
                throw new ArgumentNullException(nameof(e));
            }

            // Validation is skipped while the control writes its own text; otherwise formatting a
            // value would re-enter this check.
            if (_isUpdatingText)
            {
                return;
            }

            // Subscribers get Validating before the text is parsed. The parse then turns ',' into
            // '.' and reads the text invariantly, so ',' and '.' are the decimal separator in any culture.
            base.OnValidating(e);

            // Check si c'est un nombre
            bool isValid = decimal.TryParse(innerTextBox.Text.Replace(',', '.'),
                                            NumberStyles.Number,
                                            CultureInfo.InvariantCulture,
                                            out decimal newValue
            );

            // Ajouter le traitement spécial pour la chaine vide
            if (string.IsNullOrWhiteSpace(innerTextBox.Text))
            {
                // Blank or whitespace text counts as zero and still goes through the checks below.
                // An empty box therefore fails when zero is outside MinimumValue..MaximumValue.
                newValue = default;
                isValid = true;
            }

            // Si c'est un nomre, faire les validations en direct (attention si réelement désiré il peut entrer dans le controle tout de même en changeant le control.value)
            if (isValid)
            {
                // Contrôle du minimum
                if (newValue < _valeurMin)
                {
                    // Checks stop at the first failure, in this order: minimum, maximum, decimal
                    // places. Cancel keeps the text from being committed.
                    e.Cancel = true;
                    OnValidationError(
                        new ValidationErrorEventArgs(
                            WelveLor_Controls.DecimalTextBox_OnValidating_NbNotBelow.ToFormat(_valeurMin)
                        )
                    );
                    return;
                }

                // Contrôle du maximum
                else if (newValue > _valeurMax)
                {
                    e.Cancel = true;
                    OnValidationError(
                        new ValidationErrorEventArgs(
                            WelveLor_Controls.DecimalTextBox_OnValidating_NbNotOver.ToFormat(_valeurMax)
                        )
                    );
                    return;
                }

                // Contrôle du nombre de décimales ( <0 = illimité)
                else if (newValue.NombreDecimales() > _nbMaxDecimales & (_nbMaxDecimales >= 0))
                {
                    // Example: with MaximumDecimales 2, "1,234" is rejected and "1,23" passes. The
                    // check is skipped for any negative limit.
                    e.Cancel = true;
                    OnValidationError(
                        new ValidationErrorEventArgs(
                            WelveLor_Controls.DecimalTextBox_OnValidating_NbDecNotOver.ToFormat(
                                _nbMaxDecimales
                            )
                        )
                    );
                    return;
                }
            }

            // Ce n'est pas un nombre, c'est pas bon !
            else
            {
                // The message is built from the Text property, which returns the inner box's raw
                // text.
                e.Cancel = true;
                OnValidationError(
                    new ValidationErrorEventArgs(
                        WelveLor_Controls.DecimalTextBox_OnValidating_NbNotValid.ToFormatInvariant(Text)
                    )
                );
                return;
            }

            // Il passe les tests, la valeur est donc acceptable
            UpdateNombre(newValue);
        }

        /// <summary>
        /// Lancer la validation des liens / Maj statut
        /// </summary>
        /// <param name="e"></param>
        protected override void OnValidated(EventArgs e)
        {
            // Update statut
            _isTextValid = true;
            // This is the only place that clears the error state. It runs after each successful
            // live check and after focus-leave validation.
            MajControl();

            // Update Bindings
            foreach (Binding bind in DataBindings)
            {
                if (bind.DataSourceUpdateMode == DataSourceUpdateMode.OnValidation)
                {
                    // Every OnValidation binding is written here, not only those on Value.
                    bind.WriteValue();
                }
            }

            // Update Event
            base.OnValidated(e);
        }

        /// <summary>
        /// Selectionner tout le textbox ;)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        /// <remarks>Utiliser GotFocus pour les bugs de PreProcessMessage (test sur commit 912bed62ac9ede2ffc7aeb912646db71cd052f1e)</remarks>
        private void InnerTextBox_GotFocus(object sender, EventArgs e)
        {
            // Selecting everything on focus means typing replaces the whole number. This control's
            // GotFocus is then raised for the inner box.
            SelectAll();
            OnGotFocus(EventArgs.Empty);
        }

        /// <summary>
        /// Lors de l'appuis sur une touche
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void InnerTextBox_KeyDown(object sender, KeyEventArgs e)
        {
            // Lancer l'evennement KeyPress si c'est un chiffre
            switch (e.KeyCode)
            {
                // Possibilité d'entrer un signe "-"
                case Keys.Subtract:
                case Keys.OemMinus:
                    // Handled = false leaves the key to the inner box. A '-' is accepted at any
                    // position, and a misplaced one then fails the parse.
                    e.Handled = false;
                    break;

                // Accepter les chiffres normaux de la ligne principal
                case Keys.D0:
                case Keys.D1:
                case Keys.D2:
                case Keys.D3:
                case Keys.D4:
                case Keys.D5:
                case Keys.D6:
                case Keys.D7:
                case Keys.D8:
                case Keys.D9:
                    e.Handled = false;
                    break;

                // Accepter les chiffres du pavé numérique
                case Keys.NumPad0:
                case Keys.NumPad1:
                case Keys.NumPad2:
                case Keys.NumPad3:
                case Keys.NumPad4:
                case Keys.NumPad5:
                case Keys.NumPad6:
                case Keys.NumPad7:
                case Keys.NumPad8:
                case Keys.NumPad9:
                    e.Handled = false;
                    break;

                // Accepter Effacer
                case Keys.Back:
                case Keys.Delete:
                    e.Handled = false;
                    break;

                // Accepter les flèches
                case Keys.Left:
                case Keys.Up:
                case Keys.Right:
                case Keys.Down:
                    e.Handled = false;
                    break;

                // Accepter le "," et "."
                case Keys.Decimal:
                case Keys.Oemcomma:
                    // Si pas de décimales on ne les laisse pas passer
                    if (_nbMaxDecimales != 0)
                    {
                        e.Handled = false;
                    }
                    else
                    {
                        // With zero decimal places, separators are stopped at the key level.
                        // SuppressKeyPress is what keeps the character out of KeyPress and the
                        // text.
                        e.Handled = true;
                        e.SuppressKeyPress = true;
                        return;
                    }

                    break;

                // Tabulation ou retour chariot
                case Keys.Tab:
                case Keys.Return:
                    e.Handled = true;
                    e.SuppressKeyPress = true;
                    // Tab and Enter both move on by sending a Tab. SendWait blocks until that key
                    // has been processed.
                    SendKeys.SendWait("{TAB}");
                    break;

                // Sinon on refuse
                default:
                    e.Handled = true;
                    e.SuppressKeyPress = true;
                    // Rejected keys return before this control's KeyDown is raised, so subscribers
                    // only see accepted keys. Home, End and letters pressed with Ctrl land here
                    // too.
                    return;
            }

            // Create a new Keys event arg because we can't type change the 'e' Keyboard event args
            OnKeyDown(new KeyEventArgs(e.KeyData));
        }

        /// <summary>
        /// Lors d'une saisie dans le champs
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        [SuppressMessage(
            "Reliability",
            "CA2000:RetVal du paramètre crées et pas détruits",
            Justification = "Teste"
        )]
        private void InnerTextBox_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Remplacer les "." par des "," ;)
            if (e.KeyChar == '.')
            {
                // Mapping '.' to ',' means the box only ever receives a comma separator, matching
                // the replacements in OnValidating and MajInnerTextBox.
                e.KeyChar = ',';
            }

            // Entrée
            int wC32 = char.ConvertToUtf32(e.KeyChar.ToString(CultureInfo.CurrentCulture), 0);
            // Code points 13 and 9 are carriage return and tab. KeyDown already turned them into a
            // focus move, so they are kept out of the text.
            if (wC32 == 13 | wC32 == 9)
            {
                e.Handled = true;
            }

            // Create a new Keys event arg because we can't type change the 'e' Keyboard event args
            OnKeyPress(new KeyPressEventArgs(e.KeyChar));
        }

        /// <summary>
        /// A l'appuis d'une touche
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        [SuppressMessage(
            "Reliability",
            "CA2000:Dispose objects be fore losing scope",
            Justification = "Teste"
        )]
        private void InnerTextBox_KeyUp(object sender, KeyEventArgs e)
        {

            // Create a new Keys event arg because we can't type change the 'e' Keyboard event args
            OnKeyUp(new KeyEventArgs(e.KeyData));
        }

        /// <summary>
        /// Fin de l'état de focus sur le champs
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        [SuppressMessage(
            "Reliability",
            "CA2000:RetVal du paramètre crées et pas détruits",
            Justification = "Teste"
        )]
        private void InnerTextBox_LostFocus(object sender, EventArgs e)
        {
            // Leaving the box rewrites the text from the stored value, discarding any typed text
            // that never reached _valeur.
            ForceInnerTextBoxMaj();
            OnLostFocus(EventArgs.Empty);
        }

        /// <summary>
        /// Lors d'un changement de texte
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void InnerTextBox_TextChanged(object sender, EventArgs e)
        {
            // Text written by the control itself is not re-validated, which avoids the
            // TextChanged, UpdateNombre, TextChanged loop.
            if (_isUpdatingText)
            {
                return;
            }

            OnTextChanged(EventArgs.Empty);

            // Validation en direct
            var args = new CancelEventArgs();
            // Every keystroke is checked live. Example: typing "-" alone fails the parse and shows
            // the error colours, but leaves Value unchanged.
            OnValidating(args);
            if (!(args.Cancel))
            {
                OnValidated(EventArgs.Empty);
            }
        }


        /// <summary>
        /// Bouchon pour éviter le recyclage d'évennement infini
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void InnerTextBox_Validating(object sender, CancelEventArgs e)
        {
            // The inner box's own validation is routed to this control's checks.
            OnValidating(e);
        }

        /// <summary>
        /// Bouchon pour éviter le recyclage d'évennement infini
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void InnerTextBox_Validated(object sender, EventArgs e)
        {
            // The inner box's Validated event goes through the same reset and binding write as the
            // live path.
            OnValidated(e);
        }

        /// <summary>
        /// Bouchon pour éviter le recyclage d'évennement infini
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void InnerTextBox_Resize(object sender, EventArgs e)
        {
            // A resize of the inner box re-applies the height rule in OnResize.
            OnResize(EventArgs.Empty);
        }

        #endregion Evennements en direct de l'utilisateur (controles)

        #region Methods (overrides)

        /// <summary>
        /// Envoyer le texte à afficher
        /// </summary>
        /// <param name="value"></param>
        protected void SetText(string value)
        {
            innerTextBox.Text = value;
        }

        /// <summary>
        /// Gérer le focus
        /// </summary>
        public new void Focus()
        {
            innerTextBox.Focus();
        }

        /// <summary>
        /// Récuperer le focus
        /// </summary>
        /// <returns></returns>
        public override bool Focused
        {
            // Focus is reported from the inner box because it is the one that actually holds the
            // keyboard focus.
            get => innerTextBox.Focused;
        }

        /// <summary>
        /// Selectionner tout le contenu du TextBox
        /// </summary>
        public void SelectAll()
        {
            innerTextBox.SelectAll();
        }

        /// <summary>
        /// Sélectionner tout le contenu du TextBox
        /// </summary>
        public new void Select()
        {
            innerTextBox.Select();
        }

        /// <summary>
        /// Selectionner une partie du contenu du TextBox
        /// </summary>
        /// <param name="startIndex">Départ de la selection (0 = premier caractère)</param>
        /// <param name="length">Nombre de caractères à selectionner</param>
        public new void Select(int startIndex, int length)
        {
            innerTextBox.Select(startIndex, length);
        }

        [SuppressMessage(
            "Maintainability",
            "CA1502:Avoid excessive complexity",
            Justification = "Routine de calcul unique résulatnte de plusierus validations croisées"
        )]
        private void UpdateNombre(decimal nb, bool fromPropertySet = false)
        {
            // Si appeler par les Properties
            if (fromPropertySet)
            {
                // Min/Max control
                if (nb < _valeurMin)
                {
                    // On the property path, out-of-range values are kept. Only the flag and
                    // colours show the problem, and ValidationError is not raised.
                    _isTextValid = false;
                }

                if (nb > _valeurMax)
                {
                    _isTextValid = false;
                }

                // Max Decimales
                if ((nb.NombreDecimales() > _nbMaxDecimales) & (_nbMaxDecimales >= 0))
                {
                    _isTextValid = false;
                }

                // Update output
                MajControl();
                ForceInnerTextBoxMaj();
            }

            // Call from churrent code
            // Contrôle des différences pour event
            bool shouldRaiseValueChange;
            bool wSuppressMAJtextBox;
            // The comparison is by decimal value, so 1,5 and 1,50 are equal, and changing one into
            // the other raises no ValueChanged.
            if (_valeur != nb)
            {
                // Trailing zeros are trimmed before storing, so 1,50 is stored as 1,5. While typing,
                // the flag is true when trimming changed the string, so the user's "1,50" is left
                // in the box. A value set by code always rewrites the box.
                _valeur = nb.TrimUnnecessaryZeros();
                wSuppressMAJtextBox = !fromPropertySet &
                                      ((_valeur.ToString(CultureInfo.CurrentCulture) ?? "") !=
                                       (nb.ToString(CultureInfo.CurrentCulture) ?? ""));
                shouldRaiseValueChange = true;
            }
            else
            {
                wSuppressMAJtextBox = false;
                shouldRaiseValueChange = false;
            }

            // Placer le MAJ pour éviter l'appel à Sub Update
            _isUpdatingText = true;

            // Test d'affichage des zero
            // A typed zero that already holds the comma, such as "0," or "0,0", goes to the
            // branch below, which leaves it alone so the decimals can still be typed.
            if (((_valeur == default) | (_valeur == decimal.Zero)) &
                (fromPropertySet | !innerTextBox.Text.Contains(",")))
            {
                // With ShowZero, a zero whose text starts with '-' (for example a typed "-0") is
                // shown as a lone "-" with the caret after it, so a negative number can still be
                // typed. Without ShowZero, the box is emptied.
                if (_showZero)
                {
                    if (innerTextBox.Text.StartsWith("-", StringComparison.CurrentCulture))
                    {
                        innerTextBox.Text = "-";
                        innerTextBox.SelectionStart = 1;
                    }
                    else
                    {
                        innerTextBox.Text = "0";
                    }
                }
                else
                {
                    innerTextBox.Text = "";
                }
            }
            else
            {
                // Mise à jour du texte qu'avec un texte différent
                if (shouldRaiseValueChange)
                {
                    if (!wSuppressMAJtextBox)
                    {
                        MajInnerTextBox();
                    }
                }
                else
                {
                    // For an unchanged value, text ending in ',' or '0' is left alone, so "12," or
                    // "1,20" survive mid-typing. Other text is reformatted.
                    if (!innerTextBox.Text.EndsWith(",", StringComparison.CurrentCulture) &
                        !innerTextBox.Text.EndsWith("0", StringComparison.CurrentCulture))
                    {
                        MajInnerTextBox();
                    }
                }
            }

            // Autoriser l'update
            _isUpdatingText = false;

            // Lance l'evennement si besoin
            if (shouldRaiseValueChange)
            {
                // The event is raised after the guard flag is cleared, so handlers and binding
                // writes that set Value are processed normally.
                OnValueChanged(EventArgs.Empty);
            }
        }

        /// <summary>
        /// The value is formatted invariantly and '.' swapped for ',', giving a comma separator and
        /// no group separators in any culture: 1234.5 gives "1234,5". The caret index is saved
        /// around the rewrite.
        /// </summary>
        private void MajInnerTextBox()
        {
            // Mémoriser le curseur
            int wCurseurSave = innerTextBox.SelectionStart;

            // Update text
            innerTextBox.Text = "{0}".ToFormatInvariant(_valeur).Replace('.', ',');

            // Maj curseur
            innerTextBox.SelectionStart = wCurseurSave;
        }

        /// <summary>
        /// This is the only place where the valid or error colours and the alignment reach the
        /// inner box.
        /// </summary>
        private void MajControl()
        {
            // Update statut
            if (_isTextValid)
            {
                innerTextBox.StateCommon.Back.Color1 = _contentBackColor;
                innerTextBox.StateCommon.Content.Color1 = _foreColor;
            }
            else
            {
                innerTextBox.StateCommon.Back.Color1 = _errorContentBackColor;
                innerTextBox.StateCommon.Content.Color1 = _errorForeColor;
            }

            innerTextBox.TextAlign = _textAlign;
        }

        public override void Refresh()
        {
            // Refresh rewrites the text from the stored value before repainting.
            ForceInnerTextBoxMaj();
            base.Refresh();
        }

        private void ForceInnerTextBoxMaj()
        {
            _isUpdatingText = true;

            // Nettoyage du texte
            string val = _valeur.ToString(CultureInfo.CurrentCulture);
            // Zeros are trimmed only when a separator is present: "1,50" becomes "1,5" and "10"
            // stays "10". A zero value is then shown empty unless ShowZero is set.
            if (val.Contains(",") | val.Contains("."))
            {
                val = val.TrimEnd('0');
            }

            // Update displayed text if needed
            innerTextBox.Text = (_valeur == decimal.Zero) & !_showZero ? string.Empty : val;

            _isUpdatingText = false;
        }

        #endregion Methods (overrides)

        #region Disposal Code (Designer Generated)

        /// <summary>
        ///
        /// </summary>
        /// <param name="disposing"></param>
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // components exists only when the designer created it, hence the null check.
                if ((disposing) && (components is object))
                {
                    components.Dispose();
                }
            }
            finally
            {
                // Base disposal runs even if disposing components throws.
                base.Dispose(disposing);
            }
        }

        #endregion Disposal Code (Designer Generated)

        #region Initialisation (Designer Generated)

        /// <summary>
        /// Handlers are wired once here. The Resize handler feeds OnResize, which keeps the control
        /// at the inner box height.
        /// </summary>
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            innerTextBox = new KryptonTextBox();
            ((ISupportInitialize)this).BeginInit();
            SuspendLayout();

            // innerTextBox
            innerTextBox.Dock = DockStyle.Fill;
            innerTextBox.Location = new Point(0, 0);
            innerTextBox.Name = "innerTextBox";
            innerTextBox.Size = new Size(141, 23);
            innerTextBox.TabIndex = 0;
            innerTextBox.TextChanged += InnerTextBox_TextChanged;
            innerTextBox.GotFocus += InnerTextBox_GotFocus;
            innerTextBox.KeyDown += InnerTextBox_KeyDown;
            innerTextBox.KeyPress += InnerTextBox_KeyPress;
            innerTextBox.KeyUp += InnerTextBox_KeyUp;
            innerTextBox.LostFocus += InnerTextBox_LostFocus;
            innerTextBox.Resize += InnerTextBox_Resize;
            innerTextBox.Validating += InnerTextBox_Validating;
            innerTextBox.Validated += InnerTextBox_Validated;

            // DecimalTextBox
            AutoScaleMode = AutoScaleMode.Inherit;
            Controls.Add(innerTextBox);
            Name = "DecimalTextBox";
            Size = new Size(141, 23);
            ((ISupportInitialize)this).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        #endregion Initialisation (Designer Generated)
    }
}
