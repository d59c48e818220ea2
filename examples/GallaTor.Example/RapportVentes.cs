/*
 * Draws a single page: the title, one line per sale with the client on the left and the amount
 * right-aligned, then a rule and the bold total.
 */
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using GallaTor.Objets.Editions;

namespace GallaTor.Example;

/// <summary>Rapport d'une page : le titre, une ligne par vente et le total.</summary>
public sealed class RapportVentes : BaseEtat
{
    private readonly string _titre;
    private readonly DataTable _ventes;

    public RapportVentes(string titre, DataTable ventes) : base(titre, false, 30f, new Margins(50, 50, 50, 50), null, 1)
    {
        _titre = titre;
        _ventes = ventes;
    }

    /// <summary>
    /// A null or empty table counts as invalid data.
    /// </summary>
    protected override bool CheckDataIsValid() => _ventes != null && _ventes.Rows.Count > 0;

    protected override int InternalCalculNombrePages(EtatPrintPageEventArgs e) => 1;

    protected override void OnDocumentBeginPrint(PrintEventArgs e) { }

    protected override void OnDocumentQueryPageSettings(QueryPageSettingsEventArgs e) { }

    protected override void OnDocumentPrintPage(EtatPrintPageEventArgs e)
    {
        using var titre = new Font("Arial", 14, FontStyle.Bold);
        using var texte = new Font("Arial", 10);
        DrawString(_titre, titre, Brushes.Black, new PointF(0, 0));
        // Rows start 40 units below the title and step down by 18; with 6 sales the rule is drawn
        // at 40 + 6 × 18 + 2 = 150.
        float y = 40;
        decimal total = 0;
        foreach (DataRow vente in _ventes.Rows)
        {
            DrawString((string)vente["client"], texte, Brushes.Black, new PointF(0, y));
            DrawString(((decimal)vente["montant"]).ToString("N2"), texte, Brushes.Black, new RectangleF(200, y, 100, 16), TxtAlignTopRight);
            total += (decimal)vente["montant"];
            y += 18;
        }
        DrawLine(Pens.Black, 0, y + 2, 300, y + 2);
        DrawString("Total", titre, Brushes.Black, new PointF(0, y + 6));
        DrawString(total.ToString("N2"), titre, Brushes.Black, new RectangleF(150, y + 6, 150, 20), TxtAlignTopRight);
        PrintBasDePage(e);
        // Every row is drawn on this one page, so printing never continues onto a second page.
        e.HasMorePages = false;
    }

    protected override void OnDocumentEndPrint(PrintEventArgs e) { }
}
