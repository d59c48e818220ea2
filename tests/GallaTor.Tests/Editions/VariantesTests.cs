/*
 * Covers the mail-merge variants and the catalogue that lists them. The variants are a
 * single-group notice merge that saves one PDF per customer and an archive merge that prints
 * nothing. The catalogue loads the editions keyed by model code, and a screen loads an edition for
 * a year and prints what a search found. The screen test chains catalogue, screen and window: the
 * edition taken from the catalogue decides which merge type the screen builds.
 */
using GallaTor.Objets.Editions;
using GallaTor.Objets.References;
using Xunit;

namespace GallaTor.Tests.Editions;

[Collection("Impression")]
public class VariantesTests
{
    [Fact]
    public void AMonoGroupMailMergeUsesItsOneGroup()
    {
        var dossier = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "avis-" + Guid.NewGuid()));
        var avis = new PublipostageAvis();
        avis.Ajouter(new Client("Imbert"));
        avis.SelectAll();

        avis.SaveAsPdfFile(dossier, false);

        Assert.Equal((7, "Courrier"), (avis.CodeModele, avis.Titre));
        Assert.Equal("Avis Imbert", EditionsHost.PdfText(Path.Combine(dossier.FullName, "Client Imbert.pdf")));
    }

    [Fact]
    public void AnArchiveMailMergePrintsNothing()
    {
        var archive = new ArchiveCourrier();
        archive.Ajouter(new Client("Jacob"));
        archive.SelectAll();
        var fenetre = new FenetreImpression(archive);

        archive.Print(false);

        Assert.Empty(fenetre.Demandes);
        // The archive merge raises no window request on print, and its NombreTotal stays at the
        // one selected customer.
        Assert.Equal(1, archive.NombreTotal);
    }

    [Fact]
    public void TheCatalogueFindsTheEditions()
    {
        var catalogue = new CatalogueCourrier();

        catalogue.Charger();

        Assert.Equal(new[] { 7, 8, 9, 10 }, catalogue.Dictionary.Keys.OrderBy(k => k));
        // The edition for a code carries the merge class to build and its title.
        Assert.Equal((typeof(CourrierFacture), "Courrier"), (catalogue.GetEdition(8).ClassType, catalogue.GetEdition(8).Titre));
    }

    [Fact]
    public void TheScreenLoadsTheEditionOfTheCatalogueForAYearAndPrintsWhatASearchFound()
    {
        var catalogue = new CatalogueCourrier();
        catalogue.Charger();
        var ecran = new EcranCourrier();
        ecran.Charger(catalogue.GetEdition(8), new Annee(2026));
        var facture = Assert.IsType<CourrierFacture>(ecran.Publipostage);
        var fenetre = new FenetreImpression(facture);
        var before = EditionsHost.CompletedJobs();

        // Rechercher supplies the two customers that Imprimer then prints, one invoice each.
        facture.Rechercher(new Client("Klein"), new Client("Lemoine"));
        ecran.Imprimer();

        Assert.Equal(2026, facture.An.AnneeNumber);
        Assert.Equal(new[] { "imprimante" }, fenetre.Demandes);
        var textes = EditionsHost.WaitForPrintedFiles(before, 2).Select(f => EditionsHost.PdfText(f)).OrderBy(t => t);
        Assert.Equal(new[] { "Facture Klein", "Facture Lemoine" }, textes);
    }
}
