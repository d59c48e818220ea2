/*
 * Tests for the Krypton grid wrapper. A helper builds the grid from a field description, adds a
 * button column, shows it in a form, binds two invoices and pumps messages. The tests then check
 * the generated column types and styles, which keys start editing a decimal cell, and the CSV
 * export. The export helper runs the grid's private export command after `UserMessage` has been
 * set up and the file choice and dialog answer have been given to `Hote`. It resets `UserMessage`
 * and closes the form afterwards.
 */
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;
using GallaTor.UI.Core;
using GallaTor.Winforms.Krypton.Controls;
using Xunit;
using Grille = GallaTor.Winforms.Krypton.Controls.DataGridView;

namespace GallaTor.Tests.Winforms.Krypton;

/// <summary>
/// Tests in the same xUnit collection run one after another rather than in parallel, so these
/// window tests never show their forms at the same time.
/// </summary>
[Collection("Fenêtres")]
public class DataGridViewTests
{
    /// <summary>Ligne d'une liste d'un programme.</summary>
    public sealed class Facture
    {
        public string Client { get; set; }
        public decimal Montant { get; set; }
        public int Etat { get; set; }
        public bool Payee { get; set; }
    }

    /// <summary>
    /// Columns are looked up as "col_" plus the bound property name. For example, the field shown
    /// as "Payée" binds `Payee`, so its column is "col_Payee".
    /// </summary>
    private static Grille Grille(out Form form)
    {
        var champs = new DataFieldInfoCollection();
        champs.Add("Client", 80, "Client", true, false, FieldSortMode.Automatic, FieldColorStyle.Defaut, FieldVisualType.TextBox);
        champs.Add("Montant", 60, "Montant", false, false, FieldSortMode.NotSortable, FieldColorStyle.Jaune, FieldVisualType.DecimalTextBox);
        champs.Add("Etat", 30, "Etat", true, false, FieldSortMode.NotSortable, FieldColorStyle.Defaut, FieldVisualType.Icon);
        champs.Add("Payée", 40, "Payee", true, false, FieldSortMode.Automatic, FieldColorStyle.Vert, FieldVisualType.CheckBox);
        var grille = new Grille { Dock = DockStyle.Fill };
        grille.GenerateColumns(champs);
        grille.Columns.Add(new DataGridViewEnhancedButtonColumn { Name = "col_Voir", HeaderText = "Voir", Text = "...", UseColumnTextForButtonValue = true });
        // The form is shown before the data is bound.
        form = Hote.Afficher(grille);
        // The second invoice leaves `Payee` at its default of false, which the export writes as
        // "Non".
        grille.DataSource = new List<Facture>
        {
            new() { Client = "Dupont", Montant = 12.5m, Etat = BasicIcons.Ok, Payee = true },
            new() { Client = "Durand", Montant = 3m, Etat = BasicIcons.Warning }
        };
        // Processes pending window messages so the bound rows and cells exist before a test reads
        // them.
        Application.DoEvents();
        return grille;
    }

    [Fact]
    public void LesColonnesSuiventLaDescriptionDesChamps()
    {
        var grille = Grille(out var form);

        Assert.IsType<DataGridViewTextBoxColumn>(grille.Columns["col_Client"]);
        Assert.IsType<DataGridViewDecimalTextBoxColumn>(grille.Columns["col_Montant"]);
        Assert.IsType<DataGridViewIconColumn>(grille.Columns["col_Etat"]);
        Assert.IsType<DataGridViewCheckBoxColumn>(grille.Columns["col_Payee"]);
        // The `Jaune` color style gives this background color.
        Assert.Equal(Color.FromArgb(236, 236, 0), grille.Columns["col_Montant"].DefaultCellStyle.BackColor);
        Assert.Equal(DataGridViewColumnSortMode.NotSortable, grille.Columns["col_Montant"].SortMode);
        Assert.Equal(12.5m, grille.Rows[0].Cells["col_Montant"].Value);
        // The icon column holds the integer state as its value, but its formatted value must be an
        // image.
        Assert.IsAssignableFrom<Image>(grille.Rows[0].Cells["col_Etat"].FormattedValue);
        Assert.IsType<DataGridViewEnhancedButtonCell>(grille.Rows[0].Cells["col_Voir"]);
        form.Close();
    }

    [Fact]
    public void LesChiffresEtLeMoinsOuvrentLaSaisieDUneCelluleDecimale()
    {
        var grille = Grille(out var form);
        var cellule = grille.Rows[1].Cells["col_Montant"];

        // Digits and the minus key start editing a decimal cell, while a letter does not.
        Assert.True(cellule.KeyEntersEditMode(new KeyEventArgs(Keys.D7)));
        Assert.True(cellule.KeyEntersEditMode(new KeyEventArgs(Keys.OemMinus)));
        Assert.False(cellule.KeyEntersEditMode(new KeyEventArgs(Keys.A)));
        form.Close();
    }

    /// <summary>Lance l'export CSV de la grille comme son menu, et rend les lignes du fichier.</summary>
    private static string[] Exporter(Grille grille, Form form)
    {
        // The file path is fixed, so any file left by an earlier run is deleted first; otherwise
        // `ReadAllLines` could pass on stale content.
        var fichier = Path.Combine(Path.GetTempPath(), "gallator-export.csv");
        File.Delete(fichier);
        var boite = new WinformMessageBox(false);
        // Every message slot is routed to the same box until the `finally` block resets them to
        // null, so later tests do not inherit it.
        UserMessage.Initialize(boite, boite, boite, boite, boite);
        // Reads the private command by reflection. If that field is renamed, `GetValue` is called
        // on null and the helper fails before exporting anything.
        var commande = (KryptonCommand)typeof(Grille).GetField("_cdExporterFichierCsv", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(grille);
        try
        {
            // The file to pick and the OK answer are given to `Hote` before the command runs.
            Hote.Choisir(fichier);
            Hote.Repondre(DialogResult.OK);
            Assert.True(commande.Enabled);
            // Le menu « Exporter les données » lance cette commande.
            commande.PerformExecute();
        }
        finally
        {
            UserMessage.Initialize(null, null, null, null, null);
            form.Close();
        }
        // The file is read only after the form is closed.
        return File.ReadAllLines(fichier);
    }

    [Fact]
    public void LExportEcritLesLignesVisiblesDansUnFichierCsv()
    {
        var grille = Grille(out var form);
        // Hiding these two columns leaves only Client, Montant and Payée in the export. The header
        // is therefore "Client;Montant;Payée;", with the separator also after the last field.
        grille.Columns["col_Etat"].Visible = false;
        grille.Columns["col_Voir"].Visible = false;

        var lignes = Exporter(grille, form);

        // One header line plus the two invoices gives 3 lines.
        Assert.Equal(3, lignes.Length);
        Assert.Equal("Client;Montant;Payée;", lignes[0]);
        // Only the integer part of 12.5 is checked, so the decimal separator does not matter.
        Assert.StartsWith("Dupont;12", lignes[1]);
        Assert.EndsWith(";Oui;", lignes[1]);
        Assert.EndsWith(";Non;", lignes[2]);
    }

    [Fact]
    public void LExportLaisseDeCoteLaLigneDeSaisieDUneNouvelleLigne()
    {
        var grille = Grille(out var form);
        // A `BindingList` allows adding rows, so the grid shows an empty new-row line at the end.
        grille.DataSource = new System.ComponentModel.BindingList<Facture>((List<Facture>)grille.DataSource);
        Application.DoEvents();
        Assert.True(grille.Rows[grille.Rows.Count - 1].IsNewRow);

        // The export still gives the header plus two invoices, without the new-row line.
        Assert.Equal(3, Exporter(grille, form).Length);
    }
}
