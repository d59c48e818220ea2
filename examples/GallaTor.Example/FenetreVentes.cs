/*
 * Shows the sales of the chosen year and region in a grid and writes a PDF report of that grid.
 * The constructor builds the banner, the filter bar and the grid columns. OnLoad fills both
 * selectors and does the first load. After that, Charger reruns the query whenever either selector
 * changes. In check mode, OnShown queues a test that needs rows in the grid and a written PDF
 * file, stores the result in Verifiee and closes the form.
 */
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;
using GallaTor.Objets.References;
using GallaTor.UI.Core;
using GallaTor.Winforms.Krypton.Controls;
using GallaTor.Winforms.Krypton.Forms;
using Microsoft.Extensions.Logging;
using Grille = GallaTor.Winforms.Krypton.Controls.DataGridView;

namespace GallaTor.Example;

/// <summary>Région proposée dans la liste.</summary>
public sealed class ChoixRegion : ComboItem<string, string>
{
    /// <summary>
    /// The region name is passed for all three arguments, so the value read back through
    /// SelectedValue is the same string the query filters on.
    /// </summary>
    public ChoixRegion(string nom) : base(nom, nom, nom) { }
}

/// <summary>La fenêtre du programme : les ventes de l'année et de la région choisies, et leur rapport PDF.</summary>
public sealed class FenetreVentes : BaseForm
{
    private readonly VentesWorker _worker;
    private readonly ILogger<FenetreVentes> _journal;
    private readonly AnneeSelector _annee = new() { Width = 150 };
    private readonly LabeledComboBox _region = new() { Titre = "Région", Width = 180 };
    private readonly KryptonButton _pdf = new() { Text = "Rapport PDF", Width = 110 };
    private readonly Grille _grille = new() { Dock = DockStyle.Fill, AllowUserToAddRows = false };

    public FenetreVentes(VentesWorker worker, ILogger<FenetreVentes> journal)
    {
        _worker = worker;
        _journal = journal;
        Name = "FenetreVentes";
        Text = "Ventes";
        ClientSize = new Size(520, 420);
        ShowStatusStrip = true;
        ShowBanniere = true;
        BanniereTitre = "Ventes";
        BanniereTexte = "Les ventes de l'année et de la région choisies, lues dans PostgreSQL.";

        var champs = new DataFieldInfoCollection();
        // The lowercase names match the columns that VentesWorker.Ventes selects and that
        // RapportVentes reads.
        champs.Add("Client", 200, "client", true, false, FieldSortMode.Automatic, FieldVisualType.TextBox);
        champs.Add("Montant", 120, "montant", true, false, FieldSortMode.Automatic, FieldVisualType.DecimalTextBox);
        _grille.GenerateColumns(champs);

        var filtres = new FlowLayoutPanel { Dock = DockStyle.Top, Height = 34, Padding = new Padding(6) };
        filtres.Controls.AddRange([_annee, _region, _pdf]);
        // Ordre d'ancrage : bannière, filtres puis grille.
        Controls.Add(filtres);
        // Windows Forms lays out docked controls from the back of the z-order, so the filter bar
        // goes to the front and then the grid does: the banner and filters keep the top and the
        // Fill grid takes what remains.
        filtres.BringToFront();
        Controls.Add(_grille);
        _grille.BringToFront();

        _pdf.Click += (s, e) => ImprimerPdf();
    }

    /// <summary>Vrai quand le programme est lancé avec --check.</summary>
    public bool Verification { get; set; }

    /// <summary>Vrai quand la vérification a vu la grille remplie et le rapport écrit.</summary>
    public bool Verifiee { get; private set; }

    protected override void OnLoad(EventArgs e)
    {
        base.OnLoad(e);
        _annee.FillAnnees(2022, 2025);
        _region.Initialize([new ChoixRegion("Nord"), new ChoixRegion("Sud"), new ChoixRegion("Est"), new ChoixRegion("Ouest")]);
        // These handlers are attached only after both selectors are filled, so filling them cannot
        // run Charger with half a selection; the explicit call below then does the first load.
        _annee.AnneeChanged += (s, e) => Charger();
        _region.ValueChanged += (s, e) => Charger();
        Charger();
    }

    protected override void OnShown(EventArgs e)
    {
        base.OnShown(e);
        // BeginInvoke runs the check once OnShown has returned and the form is on screen; Verifiee
        // is true only if the grid has rows and the PDF path ImprimerPdf returns exists.
        if (Verification)
            BeginInvoke(new Action(() =>
            {
                Verifiee = _grille.Rows.Count > 0 && File.Exists(ImprimerPdf());
                Close();
            }));
    }

    private void Charger()
    {
        // HandleBaseFormEvents receives the start and end of the query; when ventes is null the
        // grid is emptied and no status or log line is written.
        var ventes = _worker.Ventes(HandleBaseFormEvents, _annee.Annee.AnneeNumber, (string)_region.SelectedValue);
        _grille.DataSource = ventes;
        if (ventes != null)
        {
            StatusSetInfo(FormIcons.Ok, "{0} ventes", ventes.Rows.Count);
            _journal.LogInformation("{Nombre} ventes chargées pour {Annee} ({Region})", ventes.Rows.Count, _annee.Annee.AnneeNumber, _region.SelectedValue);
        }
    }

    private string ImprimerPdf()
    {
        // For example, 2024 and Nord give ventes-2024-Nord.pdf in the temp folder, so each choice
        // overwrites its own file.
        var fichier = Path.Combine(Path.GetTempPath(), "ventes-" + _annee.Annee.AnneeNumber + "-" + _region.SelectedValue + ".pdf");
        // The old file is removed first, so the File.Exists check in check mode only succeeds for
        // a file written by this call.
        File.Delete(fichier);
        using (var rapport = new RapportVentes("Ventes " + _annee.Annee.AnneeNumber + " - " + _region.SelectedValue, (DataTable)_grille.DataSource))
            rapport.ImprimerPdf(fichier);
        StatusSetInfo(FormIcons.Imprime, "Rapport écrit : {0}", fichier);
        _journal.LogInformation("Rapport écrit : {Fichier}", fichier);
        return fichier;
    }
}
