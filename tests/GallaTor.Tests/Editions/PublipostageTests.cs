/*
 * Runs a mail merge of customer letters through printing and PDF export. The tests check what the
 * print window is asked, how many letters go out and the text of each printed or saved document. A
 * shared helper builds the merge and selects every customer, and a print window subscribed to the
 * merge records each request it receives. The completed print jobs are counted before each print,
 * so only the files finished afterwards are read. The tests share the printing collection, so they
 * don't run in parallel with the other printing tests.
 */
using GallaTor.Objets.Editions;
using Xunit;

namespace GallaTor.Tests.Editions;

[Collection("Impression")]
public class PublipostageTests
{
    /// <summary>
    /// Builds a merge over the given document names with one Client per name, then selects them all
    /// so every customer is part of the output.
    /// </summary>
    private static PublipostageCourrier Courrier(string[] objets, params string[] clients)
    {
        var publipostage = new PublipostageCourrier(objets);
        foreach (var nom in clients) publipostage.Ajouter(new Client(nom));
        publipostage.SelectAll();
        return publipostage;
    }

    [Fact]
    public void PrintSendsOneLetterPerCustomerToThePrinterTheUiChose()
    {
        var publipostage = Courrier(new[] { "Avis" }, "Arnaud", "Bertin", "Carre");
        var fenetre = new FenetreImpression(publipostage);
        var before = EditionsHost.CompletedJobs();

        publipostage.Print(false);

        Assert.Equal(new[] { "imprimante" }, fenetre.Demandes);
        Assert.Equal(3, publipostage.NombreElementPrinted);
        // After printing, the printed count is expected to equal the number of customers while
        // NombreTotal reads zero.
        Assert.Equal(0, publipostage.NombreTotal);
        var textes = EditionsHost.WaitForPrintedFiles(before, 3).Select(f => EditionsHost.PdfText(f)).OrderBy(t => t);
        Assert.Equal(new[] { "Avis Arnaud", "Avis Bertin", "Avis Carre" }, textes);
    }

    [Fact]
    public void SaveAsPdfFileWritesOnePdfPerCustomer()
    {
        var dossier = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "courrier-" + Guid.NewGuid()));
        var publipostage = Courrier(new[] { "Avis" }, "Dupuis", "Etienne");

        publipostage.SaveAsPdfFile(dossier, false);

        Assert.Equal(new[] { "Client Dupuis.pdf", "Client Etienne.pdf" }, dossier.GetFiles().Select(f => f.Name).OrderBy(n => n));
        Assert.Equal("Avis Etienne", EditionsHost.PdfText(Path.Combine(dossier.FullName, "Client Etienne.pdf")));
        Assert.Equal(new[] { "ouvert", "fermé" }, publipostage.Journal);
    }

    [Fact]
    public void EachDocumentOfACustomerGetsItsOwnPdfAndTheUiChoosesTheDocuments()
    {
        var dossier = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "courrier-" + Guid.NewGuid()));
        var publipostage = Courrier(new[] { "Avis", "Facture", "Relevé" }, "Fabre");
        var fenetre = new FenetreImpression(publipostage);
        // Unchecking one document in the window leaves the other two to be saved. Each gets its
        // own PDF, named after the customer and the document.
        fenetre.Decoches.Add("Relevé");

        publipostage.SaveAsPdfFile(dossier, false);

        Assert.Equal(new[] { "documents" }, fenetre.Demandes);
        Assert.Equal(new[] { "Client Fabre - Avis.pdf", "Client Fabre - Facture.pdf" }, dossier.GetFiles().Select(f => f.Name).OrderBy(n => n));
        Assert.Equal("Facture Fabre", EditionsHost.PdfText(Path.Combine(dossier.FullName, "Client Fabre - Facture.pdf")));
    }

    [Fact]
    public void PrintWritesTheHistoryThenReminderAndReprintComeFromIt()
    {
        var publipostage = Courrier(new[] { "Avis" }, "Garnier");
        new FenetreImpression(publipostage);
        var before = EditionsHost.CompletedJobs();
        // After Print with true, a history row for the customer is expected in the table, with
        // model 7 and the one-off mode.
        publipostage.Print(true, false);
        Histo histo = Histo.Table.Single(h => h.CodeExterne == "Garnier");
        Assert.Equal(7, histo.CodeModele);
        Assert.Equal(ModeEdition.Ponctuelle, histo.TypeEdition);

        publipostage.AjouterRelance(histo);
        publipostage.PrintRelance(false, false);
        publipostage.Reedition(new HistoVue(histo), false);

        // The normal letter, the reminder and the reprint from the history view give three files,
        // told apart only by the suffix on their text.
        var textes = EditionsHost.WaitForPrintedFiles(before, 3).Select(f => EditionsHost.PdfText(f)).OrderBy(t => t);
        Assert.Equal(new[] { "Avis Garnier", "Avis Garnier duplicata", "Avis Garnier relance" }, textes);
    }
}
