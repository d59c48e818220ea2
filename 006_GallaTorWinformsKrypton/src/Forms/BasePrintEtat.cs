/*
 * Provides an abstract print dialog base form: a derived form supplies the report through
 * InitializeEtat, and this class handles printer choice, copy count, an optional rate date, an
 * optional cover-page-only box and an optional choice list. The constructor with parameters fixes
 * the print mode and shows or hides those optional controls. On Load the printer list is filled,
 * or the form closes if no printer is installed. Each button asks the derived form for a report,
 * connects the base form events to it, prints or previews it, then disconnects them. MajAffiche
 * refreshes the title and button states whenever a related property changes.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;
using GallaTor.UI.Core;
using GallaTor.UI.Specialized;
using GallaTor.Objets.Editions;
using GallaTor.Winforms.Krypton.Controls;

namespace GallaTor.Winforms.Krypton.Forms
{
    /// <summary>
    /// Classe d'impression de base
    /// </summary>
    public abstract class BasePrintEtat : BaseForm
    {
        #region Attributs

        #region champs privés

        /// <summary>
        /// Text shown in the title band; only written through LibelleEdition so that the display is
        /// refreshed at the same time.
        /// </summary>
        private string _libelleEdition;
        /// <summary>
        /// Read-only and set only by the constructor with parameters; MajAffiche reads it to choose
        /// between the single print and preview buttons and the print-all button.
        /// </summary>
        private readonly ModeTraitementEtat _printMode;
        private KryptonLabel lblImprimante;
        private KryptonComboBox cmbPrinter;
        private KryptonLabel lblTypeImpression;
        private KryptonLabel lblNbCopies;
        private KryptonButton btnFermer;
        private KryptonButton btnApercu;
        private KryptonButton btnPrint;
        private KryptonGroup kryptonGroup1;
        private KryptonPanel panTitre;
        private KryptonBorderEdge kryptonBorderEdge1;
        private KryptonBorderEdge kryptonBorderEdge4;
        private KryptonBorderEdge kryptonBorderEdge3;
        private KryptonBorderEdge kryptonBorderEdge2;
        /// <summary>
        /// Its Minimum and Maximum start at 1 and 1000 in the designer and decide whether the copy
        /// count can be edited.
        /// </summary>
        private KryptonNumericUpDown nudNbCopies;
        private KryptonButton btnPrintAll;
        private LabeledDateSelector txtDtTarifs;
        private KryptonCheckBox ckUniquementPageGarde;
        private LabeledComboBox cmbChoix;
        #endregion

        #endregion

        #region Constructeurs

        /// <summary>
        /// Constructeur de classe
        /// </summary>
        /// <remarks>
        /// Pour que le designer VS 2010 fonctionne, il est necessaire que cette classe soit public même
        /// si elle ne doit pas apparaitre dans les projets les développeurs
        /// </remarks>
        protected BasePrintEtat()
        {
            // Must run first, since every constructor below and every property touches controls
            // created here.
            InitializeComponent();

            // These setters are private, so only this class can change the banner and status
            // strip; derived forms get them fixed.
            this.ShowBanniere = false;
            this.ShowStatusStrip = true;
        }

        /// <summary>
        /// Validation d'une date par le menu de cette form, cet evenement sera chargé par la form d'impression
        /// d'etat implementant cette form, et appelera le code permettant d'effectue la MAJ des prix en fonction
        /// des nouveaux parametres
        /// </summary>
        public event EventHandler DateValidated;

        /// <summary>
        /// Protected virtual so a derived form can act around the raise; with no subscriber nothing
        /// happens.
        /// </summary>
        protected virtual void OnDateValidated(EventArgs e)
        {
            DateValidated?.Invoke(this, e);
        }

        #region "Modif 12/12/2008"
        /// <summary>
        /// Constructeur de classe (Appel simple)
        /// </summary>
        /// <param name="titreFenetre">Titre de la fenetre.</param>
        protected BasePrintEtat(string titreFenetre, bool showDateTarif, bool showUniquementPageGarde,
            ModeTraitementEtat printMode) : this(titreFenetre, showDateTarif, showUniquementPageGarde, printMode, null, string.Empty)
        {
            
        }
        #endregion

        #region "Modif 23/08/12"
        /// <summary>
        /// Constructeur de classe (Appel simple)
        /// </summary>
        /// <param name="titreFenetre">Titre de la fenetre.</param>
        protected BasePrintEtat(string titreFenetre, bool showDateTarif, bool showUniquementPageGarde,
            ModeTraitementEtat printMode, StringComboItemCollection comboElements, string comboTitre) :
            this()
        {
            Text = titreFenetre;
            _printMode = printMode;

            // The date starts at the current time and is shown only when the derived form asks for
            // a rate date.
            LabeledDateSelector dtPicker = txtDtTarifs;
            dtPicker.Value = DateTime.Now;
            dtPicker.ClearOnDeletePressed = false;
            dtPicker.Visible = showDateTarif;

            KryptonCheckBox uniquPg = ckUniquementPageGarde;
            uniquPg.Checked = false;
            uniquPg.Visible = showUniquementPageGarde;

            // The label and the list are handled apart: an empty or null title with a non-null
            // collection gives a visible list without a caption.
            if (string.IsNullOrEmpty(comboTitre))
            {
                cmbChoix.ShowLabel = false;
            }
            else
            {
                cmbChoix.ShowLabel = true;
                cmbChoix.Titre = comboTitre;
            }
            
            // A null collection hides the whole choice list, whatever the title.
            if (comboElements == null)
            {
                cmbChoix.Visible = false;
            }
            else
            {
                cmbChoix.Initialize(comboElements);
                cmbChoix.Visible = true;
            }
        }
        #endregion
        #endregion

        #region Methodes Events

        private void Form_Load(object sender, EventArgs e)
        {
            // Created before the check so that, once the list is filled, its PrinterName can
            // preselect the default printer.
            var settings = new PrinterSettings();

            //Comme les erreurs ne sont pas capturées, je teste s'il n'y a pas d'imprimantes,
            //dans ce cas je le signale
            if (PrinterSettings.InstalledPrinters.Count == 0)
            {
                // With no printer the user is told and the form closes straight from Load, so no
                // report can be started.
                UserMessage.MessageCritical(WelveLor_Forms.BasePrintEtat_Form_Load_NoPrinter_Title,
                    WelveLor_Forms.BasePrintEtat_Form_Load_NoPrinter_Message,
                    Array.Empty<object>());
                Close();
            }
            else
            {
                // Chargement des imprimantes
                for (var i = 0; i <= PrinterSettings.InstalledPrinters.Count - 1; i++)
                {
                    // Adds each installed printer name, indexes 0 to Count - 1.
                    cmbPrinter.Items.Add(PrinterSettings.InstalledPrinters[i]);
                }
                
                // The list is DropDownList, so setting the text to the default printer name
                // selects the matching item.
                cmbPrinter.Text = settings.PrinterName;
                // Called only in this branch, so the buttons are refreshed only when printers
                // exist.
                MajAffiche();
            }
        }
        #endregion

        #region methodes privés

        /// <summary>
        /// Propriété pour afficher ou non la barre de status en bas de la fenetre.
        /// </summary>
        [Browsable(false)]
        [DefaultValue(true)]
        public new bool ShowStatusStrip
        {
            // Hidden from the designer and given a private setter so derived forms cannot change
            // it; the same pattern is used for the size grip and banner properties below.
            get { return base.ShowStatusStrip; }
            private set { base.ShowStatusStrip = value; }
        }

        /// <summary>
        /// Propriété pour afficher ou non la zone de resize en bas à droite de la fenetre.
        /// </summary>
        [Browsable(false)]
        public new bool ShowSizeGrip
        {
            get { return base.ShowSizeGrip; }
            private set { base.ShowSizeGrip = value; }
        }

        [Browsable(false)]
        [DefaultValue(false)]
        public new bool ShowBanniere
        {
            get { return base.ShowBanniere; }
            private set { base.ShowBanniere = value; }
        }

        [Browsable(false)]
        public new Image BanniereImage
        {
            get { return base.BanniereImage; }
            private set { base.BanniereImage = value; }
        }

        [Browsable(false)]
        public new string BanniereTitre
        {
            get { return base.BanniereTitre; }
            private set { base.BanniereTitre = value; }
        }

        [Browsable(false)]
        public new string BanniereTexte
        {
            get { return base.BanniereTexte; }
            private set { base.BanniereTexte = value; }
        }

        #region Propriétés

        /// <summary>
        /// Definition du libelle du type d'edition
        /// </summary>
        protected string LibelleEdition
        {
            get { return _libelleEdition; }
            set
            {
                // Each setter of this region calls MajAffiche so the title and copy spinner follow
                // the new value.
                _libelleEdition = value;
                MajAffiche();
            }
        }

        /// <summary>
        /// Propriete d'access au nombre de copies a imprimer
        /// </summary>
        protected int NombreCopies
        {
            get { return Convert.ToInt32(nudNbCopies.Value); }
            set
            {
                nudNbCopies.Value = value;
                MajAffiche();
            }
        }

        /// <summary>
        /// Propriete d'access au nombre de copies mini a imprimer
        /// </summary>
        protected int NombreCopiesMinimum
        {
            get { return Convert.ToInt32(nudNbCopies.Minimum); }
            set
            {
                // Changing a bound re-evaluates MultipleCopieEnabled: Minimum 1 and Maximum 1
                // disables the spinner, Maximum 5 enables it again.
                nudNbCopies.Minimum = value;
                MajAffiche();
            }
        }

        /// <summary>
        /// Propriete d'access au nombre de copies maxi a imprimer
        /// </summary>
        protected int NombreCopiesMaximum
        {
            get { return Convert.ToInt32(nudNbCopies.Maximum); }
            set
            {
                nudNbCopies.Maximum = value;
                MajAffiche();
            }
        }

        /// <summary>
        ///     Propriete ET lecture seule "MultipleCopieEnabled", si renvoies FALSE, cela signifie
        ///     que les n_cp_min et n_cp_max sont identiques donc pas d'edition multiple
        /// </summary>
        protected bool MultipleCopieEnabled
        {
            // Example: Minimum 2, Maximum 2 gives false, so exactly two copies are printed with no
            // choice.
            get { return nudNbCopies.Minimum != nudNbCopies.Maximum; }
        }
        
            /// <summary>
            ///     Propriete d'access à l'imprimante (lecture seule)
            /// </summary>
            protected string Imprimante
        {
            // The printer name as shown in the list.
            get { return cmbPrinter.Text; }
        }

        /// <summary>
        /// Propriete d'accès à la date des tarifs
        /// </summary>
        protected DateTime DateTarifs
        {
            // Read even when the selector is hidden, in which case it holds the value set by the
            // constructor or a derived form.
            get { return txtDtTarifs.Value; }
            set { txtDtTarifs.Value = value; }
        }

        /// <summary>
        /// Propriete d'accès à la page de garde.
        /// </summary>
        protected bool UniquementPageGarde
        {
            get { return ckUniquementPageGarde.Checked; }
            set { ckUniquementPageGarde.Checked = value; }
        }

        protected StringComboItem ComboCurrentItem
        {
            // Direct cast: the selected item must be a StringComboItem or null.
            get { return (StringComboItem) cmbChoix.SelectedItem; }
        }

        #endregion
        #endregion

        #region Methodes Public

        /// <summary>
        /// Méthode qui récupère le modele d'information du combobox
        /// </summary>
        protected T GiveComboCurrentModel<T>()
        {
            // No selection gives default(T), e.g. 0 for int; the cast through object fails at run
            // time if Model is not a T.
            return (ComboCurrentItem == null) ? default(T) : (T) (object) ComboCurrentItem.Model;
        }
        #endregion

        #region methodes privés

        /// <summary>
        /// Met à jour la zone d'affichage
        /// </summary>
        private void MajAffiche()
        {
            //cacher les buttons ( or gray them out ) depending on the case
            this.btnPrint.Visible = _printMode != ModeTraitementEtat.Multiples;// print
            // Print-all sits almost where btnPrint is; in Multiples mode it replaces print and
            // preview, in other modes it is hidden.
            this.btnPrintAll.Visible = _printMode == ModeTraitementEtat.Multiples;// print everything
            this.btnApercu.Visible = _printMode != ModeTraitementEtat.Multiples;// preview
            this.lblTypeImpression.Text = _libelleEdition;
            // Enabled flags are reset to true on every refresh.
            this.btnPrint.Enabled = true;
            this.btnPrintAll.Enabled = true;
            this.btnApercu.Enabled = true;
            this.cmbPrinter.Enabled = true;
            // The copy count is editable only when Minimum and Maximum differ.
            this.nudNbCopies.Enabled = MultipleCopieEnabled;
        }

        #region Handling Buttons

        private void Btn_Fermer_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Bouton d'impression
        /// </summary>
        private void Btn_Print_Click(object sender, EventArgs e)
        {
            // The report is disposed when the block ends; a null report from the derived form
            // means nothing is printed.
            using (var etat = InitializeEtat())
            {
                if (etat != null)
                {
                    // Events are connected before printing so the form receives them during
                    // Imprimer, then removed so the report no longer refers to this form.
                    ConnectBaseFormEvents(etat);
                    etat.Imprimer();
                    DisconnectBaseFormEvents(etat);
                }
            }
        }

        private void Btn_PrintAll_Click(object sender, EventArgs e)
        {
            // If the report is not a BaseEtatMulti the cast gives null and the click does nothing.
            var etatMultiple = InitializeEtat() as BaseEtatMulti;
            if (etatMultiple != null)
            {
                ConnectBaseFormEvents(etatMultiple);
                etatMultiple.ImprimerMultiples();
                DisconnectBaseFormEvents(etatMultiple);
            }
        }

        /// <summary>
        /// Bouton d'apercu
        /// </summary>
        private void Btn_Apercu_Click(object sender, EventArgs e)
        {
            // Same sequence as printing, but calls Apercu on the report.
            using (var etat = InitializeEtat())
            {

                if (etat != null)
                {
                    ConnectBaseFormEvents(etat);
                    etat.Apercu();
                    DisconnectBaseFormEvents(etat);
                }
            }
        }
        #endregion

        #region Methode Abstraite

        /// <summary>
        /// Retourne l'état à imprimer
        /// </summary>
        protected abstract BaseEtat InitializeEtat();

        #endregion

        /// <summary>
        /// Evenement validate sur UC date du tarif
        /// </summary>
        private void TxtDtTarifs_ValueChanged(object sender, EventArgs e)
        {
            // Raised on every value change of the selector, including the one made when the
            // constructor sets the initial date.
            OnDateValidated(EventArgs.Empty);
        }
        #endregion

        #region Designer

        /// <summary>
        /// The debugger steps over this layout code; controls are created, layout suspended,
        /// properties and handlers set, z-order fixed with SetChildIndex, then layout resumed.
        /// </summary>
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(BasePrintEtat));
            this.lblNbCopies = new KryptonLabel();
            this.lblImprimante = new KryptonLabel();
            this.cmbPrinter = new KryptonComboBox();
            this.lblTypeImpression = new KryptonLabel();
            this.btnPrint = new KryptonButton();
            this.btnApercu = new KryptonButton();
            this.btnFermer = new KryptonButton();
            this.kryptonGroup1 = new KryptonGroup();
            this.ckUniquementPageGarde = new KryptonCheckBox();
            this.txtDtTarifs = new LabeledDateSelector();
            this.nudNbCopies = new KryptonNumericUpDown();
            this.cmbChoix = new LabeledComboBox();
            this.panTitre = new KryptonPanel();
            this.kryptonBorderEdge4 = new KryptonBorderEdge();
            this.kryptonBorderEdge3 = new KryptonBorderEdge();
            this.kryptonBorderEdge2 = new KryptonBorderEdge();
            this.kryptonBorderEdge1 = new KryptonBorderEdge();
            this.btnPrintAll = new KryptonButton();
            ((ISupportInitialize)(this.cmbPrinter)).BeginInit();
            ((ISupportInitialize)(this.kryptonGroup1)).BeginInit();
            ((ISupportInitialize)(this.kryptonGroup1.Panel)).BeginInit();
            this.kryptonGroup1.Panel.SuspendLayout();
            this.kryptonGroup1.SuspendLayout();
            ((ISupportInitialize)(this.txtDtTarifs)).BeginInit();
            ((ISupportInitialize)(this.cmbChoix)).BeginInit();
            ((ISupportInitialize)(this.panTitre)).BeginInit();
            this.panTitre.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblNbCopies
            // 
            this.lblNbCopies.Location = new Point(4, 61);
            this.lblNbCopies.Name = "lblNbCopies";
            this.lblNbCopies.Size = new Size(116, 20);
            this.lblNbCopies.TabIndex = 2;
            this.lblNbCopies.Values.Text = "Nombres de copies";
            // 
            // lblImprimante
            // 
            this.lblImprimante.Location = new Point(3, 12);
            this.lblImprimante.Name = "lblImprimante";
            this.lblImprimante.Size = new Size(74, 20);
            this.lblImprimante.TabIndex = 0;
            this.lblImprimante.Values.Text = "Imprimante";
            // 
            // cmbPrinter
            // 
            this.cmbPrinter.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cmbPrinter.DropDownWidth = 321;
            this.cmbPrinter.Location = new Point(72, 10);
            this.cmbPrinter.Name = "cmbPrinter";
            this.cmbPrinter.Size = new Size(321, 21);
            this.cmbPrinter.TabIndex = 1;
            // 
            // lblTypeImpression
            // 
            this.lblTypeImpression.BackColor = Color.SeaShell;
            this.lblTypeImpression.Dock = DockStyle.Fill;
            this.lblTypeImpression.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold);
            this.lblTypeImpression.LabelStyle = LabelStyle.BoldPanel;
            this.lblTypeImpression.Location = new Point(0, 0);
            this.lblTypeImpression.Name = "lblTypeImpression";
            this.lblTypeImpression.Size = new Size(403, 25);
            this.lblTypeImpression.StateCommon.ShortText.ImageStyle = PaletteImageStyle.Inherit;
            this.lblTypeImpression.StateCommon.ShortText.TextH = PaletteRelativeAlign.Center;
            this.lblTypeImpression.StateCommon.ShortText.TextV = PaletteRelativeAlign.Center;
            this.lblTypeImpression.StateCommon.ShortText.Trim = PaletteTextTrim.Inherit;
            this.lblTypeImpression.TabIndex = 0;
            this.lblTypeImpression.Values.Text = "Type d'impression";
            // 
            // btnPrint
            // 
            this.btnPrint.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.btnPrint.Location = new Point(5, 146);
            this.btnPrint.Name = "btnPrint";
            this.btnPrint.Size = new Size(82, 25);
            this.btnPrint.StateCommon.Content.Image.Effect = PaletteImageEffect.Inherit;
            this.btnPrint.StateCommon.Content.Image.ImageH = PaletteRelativeAlign.Near;
            this.btnPrint.StateCommon.Content.ShortText.ImageStyle = PaletteImageStyle.Inherit;
            this.btnPrint.StateCommon.Content.ShortText.TextH = PaletteRelativeAlign.Far;
            this.btnPrint.StateCommon.Content.ShortText.Trim = PaletteTextTrim.Inherit;
            this.btnPrint.TabIndex = 1;
            this.btnPrint.Values.Image = (Image)resources.GetObject("btnPrint.Values.Image");
            this.btnPrint.Values.Text = "Imprimer";
            this.btnPrint.Click += new EventHandler(this.Btn_Print_Click);
            // 
            // btnApercu
            // 
            this.btnApercu.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.btnApercu.Location = new Point(93, 146);
            this.btnApercu.Name = "btnApercu";
            this.btnApercu.Size = new Size(157, 25);
            this.btnApercu.StateCommon.Content.Image.Effect = PaletteImageEffect.Inherit;
            this.btnApercu.StateCommon.Content.Image.ImageH = PaletteRelativeAlign.Near;
            this.btnApercu.StateCommon.Content.ShortText.ImageStyle = PaletteImageStyle.Inherit;
            this.btnApercu.StateCommon.Content.ShortText.TextH = PaletteRelativeAlign.Far;
            this.btnApercu.StateCommon.Content.ShortText.Trim = PaletteTextTrim.Inherit;
            this.btnApercu.TabIndex = 2;
            this.btnApercu.Values.Image = (Image)resources.GetObject("btnApercu.Values.Image");
            this.btnApercu.Values.Text = "Apercu avant impression";
            this.btnApercu.Click += new EventHandler(this.Btn_Apercu_Click);
            // 
            // btnFermer
            // 
            this.btnFermer.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnFermer.Location = new Point(336, 146);
            this.btnFermer.Name = "btnFermer";
            this.btnFermer.Size = new Size(71, 25);
            this.btnFermer.StateCommon.Content.Image.Effect = PaletteImageEffect.Inherit;
            this.btnFermer.StateCommon.Content.Image.ImageH = PaletteRelativeAlign.Near;
            this.btnFermer.StateCommon.Content.ShortText.ImageStyle = PaletteImageStyle.Inherit;
            this.btnFermer.StateCommon.Content.ShortText.TextH = PaletteRelativeAlign.Far;
            this.btnFermer.StateCommon.Content.ShortText.Trim = PaletteTextTrim.Inherit;
            this.btnFermer.TabIndex = 3;
            this.btnFermer.Values.Image = (Image)resources.GetObject("btnFermer.Values.Image");
            this.btnFermer.Values.Text = "Fermer";
            this.btnFermer.Click += new EventHandler(this.Btn_Fermer_Click);
            // 
            // kryptonGroup1
            // 
            this.kryptonGroup1.Location = new Point(5, 43);
            this.kryptonGroup1.Name = "kryptonGroup1";
            // 
            // kryptonGroup1.Panel
            // 
            this.kryptonGroup1.Panel.Controls.Add(this.ckUniquementPageGarde);
            this.kryptonGroup1.Panel.Controls.Add(this.txtDtTarifs);
            this.kryptonGroup1.Panel.Controls.Add(this.nudNbCopies);
            this.kryptonGroup1.Panel.Controls.Add(this.lblNbCopies);
            this.kryptonGroup1.Panel.Controls.Add(this.cmbPrinter);
            this.kryptonGroup1.Panel.Controls.Add(this.lblImprimante);
            this.kryptonGroup1.Panel.Controls.Add(this.cmbChoix);
            this.kryptonGroup1.Size = new Size(402, 98);
            this.kryptonGroup1.StateCommon.Border.DrawBorders = PaletteDrawBorders.All;
            this.kryptonGroup1.StateCommon.Border.ImageStyle = PaletteImageStyle.Inherit;
            this.kryptonGroup1.StateCommon.Border.Rounding = 7;
            this.kryptonGroup1.TabIndex = 0;
            // 
            // ckUniquementPageGarde
            // 
            this.ckUniquementPageGarde.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.ckUniquementPageGarde.Location = new Point(166, 61);
            this.ckUniquementPageGarde.Name = "ckUniquementPageGarde";
            this.ckUniquementPageGarde.Size = new Size(186, 20);
            this.ckUniquementPageGarde.TabIndex = 22;
            this.ckUniquementPageGarde.Values.Text = "Uniquement la page de garde";
            // 
            // txtDtTarifs
            // 
            this.txtDtTarifs.BackStyleType = BackStyleType.Group;
            this.txtDtTarifs.ClearOnDeletePressed = false;
            this.txtDtTarifs.Font = new Font("Arial", 8.25F);
            this.txtDtTarifs.LabelText = "Date des tarifs";
            this.txtDtTarifs.Location = new Point(180, 61);
            this.txtDtTarifs.MaxDate = new DateTime(9998, 12, 31, 0, 0, 0, 0);
            this.txtDtTarifs.MinDate = new DateTime(1753, 1, 1, 0, 0, 0, 0);
            this.txtDtTarifs.Name = "txtDtTarifs";
            this.txtDtTarifs.Size = new Size(166, 18);
            this.txtDtTarifs.TabIndex = 4;
            this.txtDtTarifs.ValueChanged += new EventHandler(this.TxtDtTarifs_ValueChanged);
            // 
            // nudNbCopies
            // 
            this.nudNbCopies.Location = new Point(118, 61);
            this.nudNbCopies.Maximum = new decimal(new int[] { 1000, 0, 0, 0 });
            this.nudNbCopies.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this.nudNbCopies.Name = "nudNbCopies";
            this.nudNbCopies.Size = new Size(56, 22);
            this.nudNbCopies.TabIndex = 3;
            this.nudNbCopies.Value = new decimal(new int[] { 1, 0, 0, 0 });
            // 
            // cmbChoix
            // 
            this.cmbChoix.BackStyleType = BackStyleType.Group;
            this.cmbChoix.Font = new Font("Arial", 8.25F);
            this.cmbChoix.Location = new Point(4, 34);
            this.cmbChoix.Name = "cmbChoix";
            this.cmbChoix.Size = new Size(389, 18);
            this.cmbChoix.TabIndex = 23;
            // 
            // panTitre
            // 
            this.panTitre.Controls.Add(this.kryptonBorderEdge4);
            this.panTitre.Controls.Add(this.kryptonBorderEdge3);
            this.panTitre.Controls.Add(this.kryptonBorderEdge2);
            this.panTitre.Controls.Add(this.kryptonBorderEdge1);
            this.panTitre.Controls.Add(this.lblTypeImpression);
            this.panTitre.Location = new Point(5, 10);
            this.panTitre.Name = "panTitre";
            this.panTitre.PanelBackStyle = PaletteBackStyle.TabCustom2;
            this.panTitre.Size = new Size(403, 25);
            this.panTitre.TabIndex = 9;
            // 
            // kryptonBorderEdge4
            // 
            this.kryptonBorderEdge4.Dock = DockStyle.Bottom;
            this.kryptonBorderEdge4.Location = new Point(1, 24);
            this.kryptonBorderEdge4.Name = "kryptonBorderEdge4";
            this.kryptonBorderEdge4.Size = new Size(401, 1);
            this.kryptonBorderEdge4.Text = "KryptonBorderEdge4";
            // 
            // kryptonBorderEdge3
            // 
            this.kryptonBorderEdge3.Dock = DockStyle.Right;
            this.kryptonBorderEdge3.Location = new Point(402, 1);
            this.kryptonBorderEdge3.Name = "kryptonBorderEdge3";
            this.kryptonBorderEdge3.Orientation = Orientation.Vertical;
            this.kryptonBorderEdge3.Size = new Size(1, 24);
            this.kryptonBorderEdge3.Text = "KryptonBorderEdge3";
            // 
            // kryptonBorderEdge2
            // 
            this.kryptonBorderEdge2.Dock = DockStyle.Left;
            this.kryptonBorderEdge2.Location = new Point(0, 1);
            this.kryptonBorderEdge2.Name = "kryptonBorderEdge2";
            this.kryptonBorderEdge2.Orientation = Orientation.Vertical;
            this.kryptonBorderEdge2.Size = new Size(1, 24);
            this.kryptonBorderEdge2.Text = "KryptonBorderEdge2";
            // 
            // kryptonBorderEdge1
            // 
            this.kryptonBorderEdge1.Dock = DockStyle.Top;
            this.kryptonBorderEdge1.Location = new Point(0, 0);
            this.kryptonBorderEdge1.Name = "kryptonBorderEdge1";
            this.kryptonBorderEdge1.Size = new Size(403, 1);
            this.kryptonBorderEdge1.Text = "KryptonBorderEdge1";
            // 
            // btnPrintAll
            // 
            this.btnPrintAll.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.btnPrintAll.Location = new Point(6, 147);
            this.btnPrintAll.Name = "btnPrintAll";
            this.btnPrintAll.Size = new Size(101, 25);
            this.btnPrintAll.StateCommon.Content.Image.Effect = PaletteImageEffect.Inherit;
            this.btnPrintAll.StateCommon.Content.Image.ImageH = PaletteRelativeAlign.Near;
            this.btnPrintAll.StateCommon.Content.ShortText.ImageStyle = PaletteImageStyle.Inherit;
            this.btnPrintAll.StateCommon.Content.ShortText.TextH = PaletteRelativeAlign.Far;
            this.btnPrintAll.StateCommon.Content.ShortText.Trim = PaletteTextTrim.Inherit;
            this.btnPrintAll.TabIndex = 10;
            this.btnPrintAll.Values.Image = (Image)resources.GetObject("btnPrintAll.Values.Image");
            this.btnPrintAll.Values.Text = "Imprimer tout";
            this.btnPrintAll.Click += new EventHandler(this.Btn_PrintAll_Click);
            // 
            // BasePrintEtat
            // 
            this.AutoScaleMode = AutoScaleMode.Inherit;
            this.ClientSize = new Size(415, 197);
            this.ControlBox = false;
            this.Controls.Add(this.panTitre);
            this.Controls.Add(this.kryptonGroup1);
            this.Controls.Add(this.btnApercu);
            this.Controls.Add(this.btnPrint);
            this.Controls.Add(this.btnFermer);
            this.Controls.Add(this.btnPrintAll);
            this.Cursor = Cursors.Default;
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.Icon = (Icon)resources.GetObject("$this.Icon");
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "BasePrintEtat";
            this.ShowStatusStrip = true;
            this.SizeGripStyle = SizeGripStyle.Hide;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "BasePrintEtat1";
            this.Load += new EventHandler(this.Form_Load);
            this.Controls.SetChildIndex(this.btnPrintAll, 0);
            this.Controls.SetChildIndex(this.btnFermer, 0);
            this.Controls.SetChildIndex(this.btnPrint, 0);
            this.Controls.SetChildIndex(this.btnApercu, 0);
            this.Controls.SetChildIndex(this.kryptonGroup1, 0);
            this.Controls.SetChildIndex(this.panTitre, 0);
            ((ISupportInitialize)(this.cmbPrinter)).EndInit();
            ((ISupportInitialize)(this.kryptonGroup1.Panel)).EndInit();
            this.kryptonGroup1.Panel.ResumeLayout(false);
            this.kryptonGroup1.Panel.PerformLayout();
            ((ISupportInitialize)(this.kryptonGroup1)).EndInit();
            this.kryptonGroup1.ResumeLayout(false);
            ((ISupportInitialize)(this.txtDtTarifs)).EndInit();
            ((ISupportInitialize)(this.cmbChoix)).EndInit();
            ((ISupportInitialize)(this.panTitre)).EndInit();
            this.panTitre.ResumeLayout(false);
            this.panTitre.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }

}
