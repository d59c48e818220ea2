/*
 * Runs the Word mail merges against a template made by ModeleWord: saving one Word file per
 * customer, printing one letter per customer, skipping a letter that its write handler cancels,
 * and the Open XML merge that writes .docx files without Word. Each test uses a fresh temporary
 * folder from WordInteropTests.Dossier, and the class shares the Impression collection with
 * WordInteropTests.
 */
using GallaTor.Tests.Editions;
using Xunit;
using W = DocumentFormat.OpenXml.Wordprocessing;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;

namespace GallaTor.Tests.Office;

/// <summary>Word mail merges: one Word file per customer, the printer, and the Open XML variant.</summary>
[Collection("Impression")]
public class PublipostageWordTests
{
    /// <summary>
    /// xUnit creates a new instance for each test, so these texts are set up before every test.
    /// </summary>
    public PublipostageWordTests()
    {
        // 004's status texts are hidden (empty): the program supplies them, here their key names.
        KeyNameTexts.Use(typeof(GallaTor.Office.Interop.ComInteropException).Assembly.GetType("GallaTor.Objets.Editions.CB_Objets_Editions"));
    }

    [Fact]
    public void MailMergeSavesOneWordFilePerCustomer()
    {
        var dossier = WordInteropTests.Dossier();
        var publipostage = new PublipostageCourriers(ModeleWord.Creer(dossier.FullName));
        // Ajouter adds the customers and then selects all elements, so every one of them is
        // merged.
        publipostage.Ajouter(new Client("Arnaud"), new Client("Bertin"), new Client("Carre"));

        // The check expects one file per customer, named "Client " plus the name with .doc, whose
        // first text line is the filled bookmark line.
        publipostage.SaveAsWordFile(dossier, false);

        Assert.Equal(3, publipostage.NombreElementPrinted);
        foreach (var nom in new[] { "Arnaud", "Bertin", "Carre" })
            Assert.Equal("Objet : " + nom, File.ReadLines(Path.Combine(dossier.FullName, "Client " + nom + ".doc")).First());
    }

    [Fact]
    public void MailMergePrintsOneLetterPerCustomer()
    {
        var publipostage = new PublipostageCourriers(ModeleWord.Creer(WordInteropTests.Dossier().FullName));
        publipostage.Ajouter(new Client("Dumas"), new Client("Eymard"));
        // The print window is attached to the merge before printing. Completed jobs are recorded
        // first so that only jobs from this print are awaited.
        new FenetreImpression(publipostage);
        var before = EditionsHost.CompletedJobs();

        publipostage.Print(false);

        // Printed files can come back in any order, so the first line of each PDF is sorted before
        // the comparison.
        var textes = EditionsHost.WaitForPrintedFiles(before, 2).Select(f => EditionsHost.PdfText(f).Split('\n')[0].Trim()).OrderBy(t => t);
        Assert.Equal(new[] { "Objet : Dumas", "Objet : Eymard" }, textes);
    }

    [Fact]
    public void ACancelledLetterIsNotSavedAndTheMergeGoesOn()
    {
        var dossier = WordInteropTests.Dossier();
        var lettre = new LettreWord(ModeleWord.Creer(dossier.FullName));
        // The write handler sets Cancel for this name, so that letter is skipped while the merge
        // goes on: two elements printed, two files saved.
        lettre.Exclus.Add("Bernard");
        var publipostage = new PublipostageLettres(lettre);
        publipostage.Ajouter(new Client("Alain"), new Client("Bernard"), new Client("Claude"));

        publipostage.SaveAsWordFile(dossier, false);

        Assert.Equal(2, publipostage.NombreElementPrinted);
        Assert.Equal(new[] { "Client Alain.doc", "Client Claude.doc" }, dossier.GetFiles("*.doc").Select(f => f.Name).OrderBy(n => n));
    }

    [Fact]
    public void OpenXmlMailMergeFillsTheTemplateIntoDocxFiles()
    {
        var dossier = WordInteropTests.Dossier();
        var publipostage = new PublipostageOpenXml(ModeleWord.Creer(dossier.FullName));
        publipostage.Ajouter(new Client("Durand"), new Client("Petit"));

        publipostage.SaveAsWordFile(dossier, false);

        // The saved file must be a Document rather than a Template, and its first two paragraphs
        // must hold the bookmark and form-field values.
        using var doc = WordprocessingDocument.Open(Path.Combine(dossier.FullName, "Client Petit.docx"), false);
        var lignes = doc.MainDocumentPart.Document.Body.Elements<W.Paragraph>().Select(p => string.Concat(p.Descendants<W.Text>().Select(t => t.Text))).ToList();
        Assert.Equal(WordprocessingDocumentType.Document, doc.DocumentType);
        Assert.Equal(new[] { "Objet : Petit", "Ville : Lyon" }, lignes.Take(2));
        Assert.True(File.Exists(Path.Combine(dossier.FullName, "Client Durand.docx")));
    }
}
