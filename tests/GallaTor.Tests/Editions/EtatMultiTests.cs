/*
 * Prints one letter for each customer name in a single run and checks that the print queue
 * produced one PDF per name. LettresClients walks its name array using the framework's count of
 * processed elements, setting the current name before each element and reporting more elements
 * while that count is below the array length. The test records completed jobs first, then waits
 * for three marked files.
 */
using System.Drawing;
using System.Drawing.Printing;
using GallaTor.Objets.Editions;
using Xunit;

namespace GallaTor.Tests.Editions;

/// <summary>A program's letter printed once for each customer in one run.</summary>
public sealed class LettresClients : BaseEtatMulti
{
    private readonly string[] _clients;
    private string _client;

    public LettresClients(params string[] clients)
        : base("Lettres clients", false, 30f, new Margins(50, 50, 50, 50), null, 1) => _clients = clients;

    /// <summary>
    /// With an empty array nothing is printed.
    /// </summary>
    protected override void OnMultiPrintInitialize(EtatMultiPrintEventArgs e) => e.HasMoreElements = _clients.Length > 0;

    /// <summary>
    /// The count is the index, so the first element takes index 0. With three names, the end check
    /// sees 3 after the third element and stops.
    /// </summary>
    protected override void OnMultiPrintBeginElement(EtatMultiPrintEventArgs e) => _client = _clients[e.NombreElementsTraites];

    protected override void OnMultiPrintEndElement(EtatMultiPrintEventArgs e) => e.HasMoreElements = e.NombreElementsTraites < _clients.Length;

    protected override void OnMultiPrintTerminate(EtatMultiPrintEventArgs e) { }

    /// <summary>
    /// Data is valid only once an element has set a current name.
    /// </summary>
    protected override bool CheckDataIsValid() => _client != null;

    protected override int InternalCalculNombrePages(EtatPrintPageEventArgs e) => 1;

    protected override void OnDocumentBeginPrint(PrintEventArgs e) { }

    protected override void OnDocumentQueryPageSettings(QueryPageSettingsEventArgs e) { }

    protected override void OnDocumentPrintPage(EtatPrintPageEventArgs e)
    {
        using var font = new Font("Arial", 12);
        this.DrawString("Cher client " + _client, font, Brushes.Black, new PointF(0, 0));
        this.DrawString(EditionsHost.Marque, font, Brushes.Black, new PointF(0, 40));
    }

    protected override void OnDocumentEndPrint(PrintEventArgs e) { }
}

[Collection("Impression")]
public class EtatMultiTests
{
    [Fact]
    public void ImprimerMultiplesPrintsOneJobPerCustomer()
    {
        var before = EditionsHost.CompletedJobs();

        using (var lettres = new LettresClients("Durand", "Martin", "Petit"))
        {
            lettres.ImprimerMultiples();
        }

        var printed = EditionsHost.WaitForPrintedFiles(before, 3);
        // The files can complete in any order, so their text is sorted before comparing.
        Assert.Equal(new[] { "Durand", "Martin", "Petit" },
            printed.Select(EditionsHost.PdfText).Select(t => t.Replace("Cher client ", "")).OrderBy(n => n));
    }
}
