/*
 * Prints a two-page report drawn with the framework's text, table, line, rectangle and footer
 * helpers to a PDF file, to the default queue and to a preview. The tests check the page count,
 * orientation and text of the PDF, that printing to the queue still works after a PDF, that a
 * preview handler gets a document it can render, and that a preview without a handler throws.
 */
using System.Drawing;
using System.Drawing.Printing;
using GallaTor.Objets.Editions;
using GallaTor.UI.Core;
using Xunit;

namespace GallaTor.Tests.Editions;

/// <summary>A program's two-page report: a title, a table, lines, a box and the footer on each page.</summary>
public sealed class RapportVentes : BaseEtat
{
    public RapportVentes(bool paysage, string imprimante = null)
        : base("Rapport des ventes", paysage, 30f, new Margins(50, 50, 50, 50), imprimante, 1)
    {
    }

    /// <summary>
    /// No printer is passed by default, and the test expects the system default "PDF" here.
    /// </summary>
    public string Imprimante => this.Document.PrinterSettings.PrinterName;

    protected override bool CheckDataIsValid() => true;

    protected override int InternalCalculNombrePages(EtatPrintPageEventArgs e) => 2;

    protected override void OnDocumentBeginPrint(PrintEventArgs e) { }

    protected override void OnDocumentQueryPageSettings(QueryPageSettingsEventArgs e) { }

    protected override void OnDocumentPrintPage(EtatPrintPageEventArgs e)
    {
        using (var titre = new Font("Arial", 14, FontStyle.Bold))
        {
            this.DrawString("Ventes page " + this.CurrentPageNumber, titre, Brushes.Black, new PointF(0, 0));
        }
        // The returned y is where the line, box and mark below are placed.
        float y = this.PrintTableau(new PointF(0, 40), 3, 4, 20, 100);
        using (var texte = new Font("Arial", 10))
        {
            // The same origin and sizes as the table place this text in cell 1, 0 of that table.
            this.DrawString("Nord", texte, Brushes.Black, GetCaseTableau(new PointF(0, 40), 1, 0, 20, 100, new Margins(2, 2, 2, 2)), this.TxtAlignMiddleLeft);
        }
        this.DrawLine(Pens.Black, 0, y + 20, 400, y + 20);
        this.DrawRectangle(Pens.Black, 0, y + 40, 200, 60);
        this.DrawString(EditionsHost.Marque, new Font("Arial", 6), Brushes.Black, new PointF(0, y + 120));
        // The footer supplies the "2/2" text the PDF test looks for.
        this.PrintBasDePage(e);
        // Pages continue until CurrentPageNumber reaches TotalPages, which is 2 from
        // InternalCalculNombrePages.
        e.HasMorePages = this.CurrentPageNumber < this.TotalPages;
    }

    protected override void OnDocumentEndPrint(PrintEventArgs e) { }
}

[Collection("Impression")]
public class EtatTests
{
    [Theory]
    [InlineData(false)]
    [InlineData(true)]
    public void ImprimerPdfWritesTheTwoPagesWithTextTableAndFooter(bool paysage)
    {
        // The flag is part of the name, so the two cases write separate files.
        string path = Path.Combine(Path.GetTempPath(), "rapport-" + paysage + ".pdf");
        using (var rapport = new RapportVentes(paysage))
        {
            rapport.ImprimerPdf(path);
        }

        var (pages, width, height) = EditionsHost.PdfInfo(path);
        Assert.Equal(2, pages);
        Assert.Equal(paysage, width > height);
        string text = EditionsHost.PdfText(path);
        Assert.Contains("Ventes page 1", text);
        Assert.Contains("Ventes page 2", text);
        Assert.Contains("Nord", text);
        Assert.Contains("2/2", text);
    }

    [Fact]
    public void ImprimerSendsTheReportToTheDefaultCupsQueueEvenAfterAPdf()
    {
        using var rapport = new RapportVentes(false);
        // No printer named: the system's default printer (the cups-pdf queue) is used.
        Assert.Equal("PDF", rapport.Imprimante);
        rapport.ImprimerPdf(Path.Combine(Path.GetTempPath(), "rapport-avant.pdf"));
        // Jobs are recorded after the PDF, so only the queue job is waited for.
        var before = EditionsHost.CompletedJobs();

        rapport.Imprimer();

        string printed = Assert.Single(EditionsHost.WaitForPrintedFiles(before, 1));
        Assert.Equal(2, EditionsHost.PdfInfo(printed).Pages);
        Assert.Contains("Ventes page 2", EditionsHost.PdfText(printed));
    }

    [Fact]
    public void ApercuHandsTheDocumentToThePreviewOfTheUi()
    {
        using var rapport = new RapportVentes(true);
        int pages = 0;
        rapport.ParentRequireGdiPrintPreviewUI += (s, e) =>
        {
            // What a preview control does: render the pages in memory.
            var preview = new PreviewPrintController();
            // Rendering into a PreviewPrintController keeps the pages in memory, and Handled tells
            // the report the preview was shown.
            e.Document.PrintController = preview;
            e.Document.Print();
            pages = preview.GetPreviewPageInfo().Length;
            e.Handled = true;
        };

        rapport.Apercu();

        Assert.Equal(2, pages);
    }

    [Fact]
    public void ApercuWithNoPreviewInTheUiIsRefused()
    {
        using var rapport = new RapportVentes(false);
        // With no preview handler attached, Apercu throws NotImplementedException.
        Assert.Throws<NotImplementedException>(() => rapport.Apercu());
    }
}
