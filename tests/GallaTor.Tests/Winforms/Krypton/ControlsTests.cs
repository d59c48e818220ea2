/*
 * Tests the Krypton input controls, each shown on a plain test form through Hote. The checks cover
 * decimal entry across cultures and its limits, nullable dates and the delete key, and the year
 * and printer selectors. They also cover a combo bound to typed items, the text box, the file and
 * folder pickers answered by Hote's timers, the select-all and select-none buttons, and the group
 * background.
 */
using System.Drawing.Printing;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;
using GallaTor.UI.Core;
using GallaTor.Winforms.Krypton.Controls;
using Xunit;

namespace GallaTor.Tests.Winforms.Krypton;

[Collection("Fenêtres")]
public class ControlsTests
{
    /// <summary>Élément de liste d'un programme.</summary>
    private sealed class Pays : ComboItem<int, string>
    {
        /// <summary>
        /// Value is the id, the shown text is the name, and the model is the upper-cased name,
        /// which GiveSelectedModel returns later.
        /// </summary>
        public Pays(int id, string nom) : base(id, nom, nom.ToUpperInvariant()) { }
    }

    /// <summary>Sélecteur dont le test relâche une touche.</summary>
    private sealed class DateAuClavier : DateSelector
    {
        /// <summary>
        /// Exposes OnKeyUp so the test can send a key release without a window.
        /// </summary>
        public void Relacher(Keys touche) => OnKeyUp(new KeyEventArgs(touche));
    }

    /// <summary>
    /// Hote.Trouver searches depth first and returns the first TextBox, the one inside the
    /// composite control, so the control's own text handling runs.
    /// </summary>
    private static void Saisir(Control champ, string texte) => Hote.Trouver<TextBox>(champ).Text = texte;

    [Theory]
    [InlineData("en-US")]
    [InlineData("fr-FR")]
    public void LaSaisieDecimaleLitLaVirguleEtLePointDansToutesLesCultures(string culture)
    {
        var avant = Thread.CurrentThread.CurrentCulture;
        // The culture is switched for this thread only and restored in finally, so other tests
        // keep theirs.
        Thread.CurrentThread.CurrentCulture = new CultureInfo(culture);
        try
        {
            var champ = new DecimalTextBox { ShowZero = true };
            var form = Hote.Afficher(champ);
            // With ShowZero on, a partial "0," must stay exactly as typed.
            Saisir(champ, "0,");
            var zero = Hote.Trouver<TextBox>(champ).Text;
            Saisir(champ, "1,5");
            var virgule = champ.Value;
            // Comma and point are both read as the decimal separator, whichever culture is active.
            Saisir(champ, "2.25");
            var saisie = champ.Value;
            // Setting the value shows "2,5" in both cultures: the trailing zero is dropped and a
            // comma is used.
            champ.Value = 2.50m;
            var affiche = Hote.Trouver<TextBox>(champ).Text;
            form.Close();

            Assert.Equal("0,", zero);
            Assert.Equal(1.5m, virgule);
            Assert.Equal(2.25m, saisie);
            Assert.Equal("2,5", affiche);
        }
        finally
        {
            Thread.CurrentThread.CurrentCulture = avant;
        }
    }

    [Fact]
    public void LaSaisieHorsLimitesOuTropDeDecimalesEstRefusee()
    {
        // Limits are 0 to 100 with at most two decimals. "12,5" is accepted; each of the three
        // entries after it is refused and leaves the value at 12.5.
        var champ = new LabeledDecimalTextBox { MinimumValue = 0, MaximumValue = 100, MaximumDecimales = 2 };
        var erreurs = new List<string>();
        champ.ValidationError += (s, e) => erreurs.Add(e.Message);
        var form = Hote.Afficher(champ);

        Saisir(champ, "12,5");
        Saisir(champ, "150");
        Saisir(champ, "1,234");
        Saisir(champ, "-3");
        form.Close();

        Assert.Equal(12.5m, champ.Value);
        // Distinct allows a message to be raised more than once. The indexed asserts expect the
        // first two entries to come from "150" and "1,234", in that order.
        Assert.Equal(3, erreurs.Distinct().Count());
        Assert.Contains("100", erreurs[0]);
        Assert.Contains("2", erreurs[1]);
    }

    [Fact]
    public void LaDatePeutEtreVide()
    {
        var champ = new LabeledDateSelector();
        var changements = 0;
        var form = Hote.Afficher(champ);
        // Subscribed after showing, so only the two assignments below are counted.
        champ.ValueNullableChanged += (s, e) => changements++;

        champ.ValueNullable = new DateTime(2024, 3, 1);
        var remplie = (champ.Checked, champ.Value);
        champ.ValueNullable = null;
        form.Close();

        Assert.Equal((true, new DateTime(2024, 3, 1)), remplie);
        Assert.False(champ.Checked);
        Assert.Equal(default, champ.Value);
        // An empty date reads back as DBNull.Value, not null, with Value at default(DateTime).
        Assert.Equal(DBNull.Value, champ.ValueNullable);
        Assert.True(changements >= 2);
    }

    [Fact]
    public void SupprEffaceLaDateSeulementSiClearOnDeletePressed()
    {
        var efface = new DateAuClavier { ValueNullable = new DateTime(2024, 3, 1) };
        // ClearOnDeletePressed clears by default, as the first selector shows; the second selector
        // turns it off.
        var garde = new DateAuClavier { ClearOnDeletePressed = false, ValueNullable = new DateTime(2024, 3, 1) };

        efface.Relacher(Keys.Delete);
        garde.Relacher(Keys.Delete);

        Assert.False(efface.Checked);
        Assert.True(garde.Checked);
    }

    [Fact]
    public void LeChoixDAnneeProposeLaPeriodeEtSignaleLAnneeChoisie()
    {
        var champ = new AnneeSelector();
        var vues = new List<int?>();
        champ.AnneeChanged += (s, e) => vues.Add(champ.Annee?.AnneeNumber);
        var form = Hote.Afficher(champ);

        champ.FillAnnees(2020, 2024);
        // Filling 2020 to 2024 selects the latest year first.
        var premiere = champ.Annee.AnneeNumber;
        champ.Annee = new GallaTor.Objets.References.Annee(2021);
        form.Close();

        Assert.Equal(2024, premiere);
        Assert.Equal(2021, champ.Annee.AnneeNumber);
        Assert.Equal(2021, vues[vues.Count - 1]);
        // No handler call may see an empty year, neither during the fill nor during the change.
        Assert.DoesNotContain(null, vues);
        // A start year later than the end year is refused.
        Assert.Throws<ArgumentOutOfRangeException>(() => champ.FillAnnees(2024, 2020));
    }

    [Fact]
    public void LeChoixDImprimanteListeLesFilesCupsEtPrendCelleParDefaut()
    {
        var champ = new PrinterSelector();
        var form = Hote.Afficher(champ);
        // The list is filled at EndInit. The test needs at least one installed printer and expects
        // the system default to be selected.
        champ.BeginInit();
        champ.EndInit();
        form.Close();

        Assert.NotEmpty(PrinterSettings.InstalledPrinters);
        Assert.Equal(PrinterSettings.InstalledPrinters.Count, champ.Count);
        Assert.Equal(new PrinterSettings().PrinterName, champ.SelectedPrinterName);
    }

    [Fact]
    public void LaListeSeLieAuxElementsEtDonneLeTexteEtLeModeleChoisis()
    {
        var champ = new LabeledComboBox();
        var form = Hote.Afficher(champ);
        champ.Initialize(new List<IComboBindableItem> { new Pays(1, "France"), new Pays(2, "Suisse") });
        var premier = champ.SelectedValue;
        // Initialize selects the first item. The value must then be set as an int, matching the
        // items' id type.
        champ.SelectedValue = 2;

        Assert.Equal(1, premier);
        Assert.Equal("Suisse", champ.SelectedText);
        Assert.Equal("SUISSE", champ.GiveSelectedModel<string>());
        Assert.Throws<InvalidCastException>(() => champ.SelectedValue = "2");
        // A second Initialize replaces the items and again selects the first one.
        champ.Initialize(new[] { new Pays(3, "Italie") }.Select(p => (IComboBindableItem)p));
        Assert.Equal("Italie", champ.SelectedText);
        champ.Clear();
        // Clearing and then setting null must not throw. There is no assert here, so an exception
        // alone fails the test.
        champ.SelectedValue = null;
        form.Close();
    }

    [Fact]
    public void LeChampTexteRendLeTexteSaisi()
    {
        var champ = new LabeledTextBox { LabelText = "Nom", MaxLength = 5 };
        var form = Hote.Afficher(champ);
        Saisir(champ, "Dupont");

        // MaxLength limits what a user types, not text set through Text, so all six letters come
        // back while the inner box still reports 5.
        Assert.Equal("Dupont", champ.Text);
        Assert.Equal(5, Hote.Trouver<TextBox>(champ).MaxLength);
        form.Close();
    }

    [Fact]
    public void LesSelecteursDeFichierEtDeDossierRendentLeChoixDuDialogue()
    {
        // A fixed temporary folder; CreateDirectory leaves it as it is if it already exists.
        var dossier = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "gallator-choix")).FullName;
        var fichier = Path.Combine(dossier, "a.txt");
        File.WriteAllText(fichier, "x");
        var ouvrir = new LabeledOpenFileTextBox();
        var enregistrer = new LabeledSaveFileTextBox();
        var repertoire = new LabeledSelectFolderTextBox { Dock = DockStyle.Bottom };
        var evenements = new List<string>();
        ouvrir.FileChanged += (s, e) => evenements.Add("fichier");
        repertoire.FolderChanged += (s, e) => evenements.Add("dossier");
        var form = Hote.Afficher(ouvrir, enregistrer, repertoire);

        // Each dialog is modal, so its answer is armed before the button click that opens it.
        Hote.Choisir(fichier);
        Hote.Trouver<Button>(ouvrir).PerformClick();
        Hote.Choisir(Path.Combine(dossier, "b.csv"));
        // An OK answer is also armed; it clicks the first OK button that any open form shows.
        Hote.Repondre(DialogResult.OK);
        Hote.Trouver<Button>(enregistrer).PerformClick();
        Saisir(repertoire, dossier);
        // The folder is typed into the box first; the folder dialog is then confirmed without
        // setting a path.
        Hote.Choisir(null);
        Hote.Trouver<Button>(repertoire).PerformClick();
        form.Close();

        Assert.Equal(fichier, ouvrir.NomFichier);
        Assert.True(ouvrir.FichierIsValid);
        Assert.Equal(Path.Combine(dossier, "b.csv"), enregistrer.NomFichier);
        Assert.Equal(dossier, repertoire.Repertoire.FullName);
        // Each subscribed picker must raise its event exactly once, the file picker first. The
        // save picker has no handler here.
        Assert.Equal(new[] { "fichier", "dossier" }, evenements);
    }

    [Fact]
    public void LesBoutonsToutEtRienCochentLaListeLiee()
    {
        var liste = new CheckedListBox { Dock = DockStyle.Top };
        liste.Items.AddRange(new object[] { "a", "b", "c" });
        var choix = new MultiSelect { Dock = DockStyle.Bottom };
        choix.SelectAll += (s, e) => { for (var i = 0; i < liste.Items.Count; i++) liste.SetItemChecked(i, true); };
        choix.SelectNone += (s, e) => { for (var i = 0; i < liste.Items.Count; i++) liste.SetItemChecked(i, false); };
        var form = Hote.Afficher(liste, choix);
        var tout = (Button)choix.Controls.Find("btnSelectAll", true)[0];
        var rien = (Button)choix.Controls.Find("btnSelectNone", true)[0];

        tout.PerformClick();
        // Clicked before LinkedElementsCount is set. The handler would check every item if
        // SelectAll were raised, so a count of zero shows it wasn't.
        var sansElements = liste.CheckedItems.Count;
        choix.LinkedElementsCount = liste.Items.Count;
        tout.PerformClick();
        var apresTout = liste.CheckedItems.Count;
        rien.PerformClick();
        form.Close();

        Assert.Equal(0, sansElements);
        Assert.Equal(3, apresTout);
        Assert.Empty(liste.CheckedItems);
    }

    [Fact]
    public void LeGroupeTransmetSonFondAuxControlesQuIlContient()
    {
        var groupe = new GroupBoxPanel();
        var champ = new LabeledTextBox();
        groupe.Panel.Controls.Add(champ);
        var form = Hote.Afficher(groupe);

        // Set after the field is already in the panel, so the group must pass the style down to
        // controls it already holds.
        groupe.BackStyleType = BackStyleType.Group;
        form.Close();

        Assert.Equal(BackStyleType.Group, champ.BackStyleType);
        // The Group style is expected to map to the ControlClient palette style.
        Assert.Equal(PaletteBackStyle.ControlClient, groupe.GroupBackStyle);
    }
}
