/*
 * Drives one Word letter through Word interop. The merge saves the filled template as a Word file
 * and as a PDF, and prints it on the printer chosen through the print window; a WordApplication
 * must close the documents it opened when it quits. Dossier gives each test, here and in
 * PublipostageWordTests, its own new folder under the temp path, named with a new Guid.
 */
using GallaTor.Tests.Editions;
using Xunit;
using Interop = GallaTor.Office.Interop;

namespace GallaTor.Tests.Office;

/// <summary>A Word letter from a template (BaseWordInteropDocument), filled and saved through Word.</summary>
[Collection("Impression")]
public class WordInteropTests
{
    public WordInteropTests()
    {
        // 004's status texts are hidden (empty): the program supplies them, here their key names.
        KeyNameTexts.Use(typeof(GallaTor.Office.Interop.ComInteropException).Assembly.GetType("GallaTor.Objets.Editions.CB_Objets_Editions"));
    }

    internal static DirectoryInfo Dossier() => Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "word-" + Guid.NewGuid()));

    [Fact]
    public void LetterFromTemplateIsFilledThenSavedAsWordFileAndAsPdf()
    {
        var dossier = Dossier();
        var publipostage = new PublipostageLettres(new LettreWord(ModeleWord.Creer(dossier.FullName)));

        publipostage.Ajouter(new Client("Dupont"));
        publipostage.SaveAsWordFile(dossier, false);
        publipostage.Ajouter(new Client("Dupont"));
        publipostage.SaveAsPdfFile(dossier, false);

        // Row 2 gets "Stylo" and 2. A row added below it gets the quantity copied from row 2,
        // column 2, before "Cahier" is set in its first cell. The listing ends with a blank line
        // and the run's mark.
        Assert.Equal(new[] { "Objet : Dupont", "Ville : Lyon", "", "Article\tQuantité", "Stylo\t2", "Cahier\t2", "", EditionsHost.Marque },
            File.ReadAllLines(Path.Combine(dossier.FullName, "Client Dupont.doc")));
        string pdf = EditionsHost.PdfText(Path.Combine(dossier.FullName, "Client Dupont.pdf"));
        Assert.Contains("Objet : Dupont", pdf);
        Assert.Contains("Cahier 2", pdf);
    }

    [Fact]
    public void LetterIsPrintedOnThePrinterTheUiChose()
    {
        var dossier = Dossier();
        var publipostage = new PublipostageLettres(new LettreWord(ModeleWord.Creer(dossier.FullName)));
        publipostage.Ajouter(new Client("Martin"));
        var fenetre = new FenetreImpression(publipostage);
        var before = EditionsHost.CompletedJobs();

        publipostage.Print(false);

        // The window was asked once, for the printer, and exactly one printed file holds the
        // letter.
        Assert.Equal(new[] { "imprimante" }, fenetre.Demandes);
        Assert.Contains("Objet : Martin", EditionsHost.PdfText(Assert.Single(EditionsHost.WaitForPrintedFiles(before, 1))));
    }

    [Fact]
    public void QuittingWordClosesTheDocumentsItOpened()
    {
        var word = Interop.WordApplication.NewInstance();
        word.OpenApplication(false);
        word.OpenDocument(ModeleWord.Creer(Dossier().FullName));

        word.Quit();

        Assert.Equal(0, word.ActiveDocumentsCount);
    }
}
