using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using W = DocumentFormat.OpenXml.Wordprocessing;
using GallaTor.Objets.Editions;
using GallaTor.Tests.Editions;

namespace GallaTor.Tests.Office;

// A program's Word letters, as it would write them: the template (made here with the Open XML SDK), the letter
// filled through Word (interop) or through Open XML, its group and its mail merges.

public static class ModeleWord
{
    /// <summary>
    /// A Word template: the bookmark "Nom", the text form field "Ville", the table "Lignes" (a header and an empty
    /// row) inside a bookmark, and the run's mark (so a test finds its printed pages).
    /// </summary>
    public static string Creer(string dossier)
    {
        string path = Path.Combine(dossier, "modele.dotx");
        using var doc = WordprocessingDocument.Create(path, WordprocessingDocumentType.Template);
        W.TableRow Ligne(params string[] textes) => new(textes.Select(t => new W.TableCell(new W.Paragraph(new W.Run(new W.Text(t))))));
        doc.AddMainDocumentPart().Document = new W.Document(new W.Body(
            new W.Paragraph(new W.Run(new W.Text("Objet : ") { Space = SpaceProcessingModeValues.Preserve }),
                new W.BookmarkStart { Id = "1", Name = "Nom" }, new W.Run(new W.Text("[nom]")), new W.BookmarkEnd { Id = "1" }),
            new W.Paragraph(new W.Run(new W.Text("Ville : ") { Space = SpaceProcessingModeValues.Preserve }),
                new W.Run(new W.FieldChar(new W.FormFieldData(new W.FormFieldName { Val = "Ville" }, new W.TextInput())) { FieldCharType = W.FieldCharValues.Begin }),
                new W.Run(new W.FieldCode(" FORMTEXT ")),
                new W.Run(new W.FieldChar { FieldCharType = W.FieldCharValues.Separate }),
                new W.Run(new W.Text("[ville]")),
                new W.Run(new W.FieldChar { FieldCharType = W.FieldCharValues.End })),
            new W.Paragraph(new W.BookmarkStart { Id = "2", Name = "Lignes" }),
            new W.Table(Ligne("Article", "Quantité"), Ligne("", "")),
            new W.Paragraph(new W.BookmarkEnd { Id = "2" }),
            new W.Paragraph(new W.Run(new W.Text(EditionsHost.Marque)))));
        return path;
    }
}

/// <summary>The letter filled through Word: the customer's name, the town and two lines of the table.</summary>
public sealed class LettreWord : BaseWordInteropDocument<Client>
{
    public LettreWord(string modele) : base(1)
    {
        this.LoadingDocuments += (s, e) => e.ModeleFileName = modele;
        this.DocumentBeginWriteData += (s, e) =>
        {
            e.Document.BookmarkSetTexte("Nom", e.DataEntity.Nom);
            e.Document.FormFieldSetValue("Ville", "Lyon");
            e.Document.TableauSetValeurCellule("Lignes", 2, 1, "Stylo");
            e.Document.TableauSetValeurCellule("Lignes", 2, 2, "2");
            e.Document.TableauAjouterLignesDessous("Lignes", 2, 1);
            e.Document.TableauCopieCellule("Lignes", 2, 2, 3, 2);
            e.Document.TableauSetValeurCellule("Lignes", 3, 1, "Cahier");
            e.Cancel = Exclus.Contains(e.DataEntity.Nom);
            e.Handled = true;
        };
        this.DocumentResetWrittenData += (s, e) => e.Handled = true;
    }

    /// <summary>Customers the program writes nothing to: their letter is cancelled.</summary>
    public HashSet<string> Exclus { get; } = new();

    public override string Description => "Lettre";
}

/// <summary>The letter filled in an Open XML document (no Word).</summary>
public sealed class LettreOpenXml : BaseWordOpenXmlDocument<Client>
{
    public LettreOpenXml(string modele) : base(1)
    {
        this.LoadingDocuments += (s, e) => e.TemplateFileName = modele;
        this.DocumentBeginWriteData += (s, e) =>
        {
            e.Document.BookmarkSetTexte("Nom", e.DataEntity.Nom);
            e.Document.FormFieldSetValue("Ville", "Lyon");
            e.Handled = true;
        };
        this.DocumentResetWrittenData += (s, e) => e.Handled = true;
    }

    public override string Description => "Lettre";
}

public sealed class GroupeLettres : BaseOfficeGroupeDocument<Client>
{
    public GroupeLettres(params BaseDocument<Client>[] lettres) : base(SuiviBehaviour.SelonChoixUtilisateur)
    {
        foreach (var lettre in lettres) this.AddDocument(lettre);
    }

    public override int CodeModele => 20;
    public override string Titre => "Lettres";
    public override bool ShowInList => true;
    public override bool HasReedition => false;
    protected override bool CanHistoriseEdition => false;
    protected override IEditHisto CreateEditionInitiale(Client entity, ModeEdition modeEdition, bool suiviReponse) => null;
    protected override IEditHisto CreateEditionRelance(IEditHisto edit, bool suiviReponse) => null;
}

/// <summary>The mail merge of Word letters, one group, through Word; each customer gets a fresh letter.</summary>
public sealed class PublipostageLettres : BaseOfficeInteropMonoGroupPublipostage<Client>
{
    public PublipostageLettres(params BaseDocument<Client>[] lettres) : base(new GroupeLettres(lettres)) { }
    public void Ajouter(params Client[] clients) { foreach (var c in clients) this.InternalAjouterElement(c); this.SelectAll(); }
    public override bool CanEditMasse => true;
    public override bool CanEditPonctuelle => true;
    public override bool CanEditRelance => false;
    public override bool CanSuiviReponse => false;
    protected override bool AllowChooseDocuments => false;
    protected override bool OpenDocumentOnEachElement => true;
    protected override Client LoadEntity(IEditHisto edit) => null;
    protected override bool UpdateEditToDatabase(IEditHistoView edit) => true;
}

/// <summary>The same mail merge with its groups given by an event (several groups possible).</summary>
public sealed class PublipostageCourriers : BaseOfficeInteropPublipostage<Client>
{
    public PublipostageCourriers(string modele) => this.LoadingGroupeDocuments += (s, e) => e.Groupes.Add(new GroupeLettres(new LettreWord(modele)));
    public void Ajouter(params Client[] clients) { foreach (var c in clients) this.InternalAjouterElement(c); this.SelectAll(); }
    public override bool HasReedition => false;
    public override int CodeModele => 21;
    public override bool ShowInList => true;
    public override string Titre => "Courriers";
    public override bool CanEditMasse => true;
    public override bool CanEditPonctuelle => true;
    public override bool CanEditRelance => false;
    public override bool CanSuiviReponse => false;
    protected override bool AllowChooseDocuments => false;
    protected override bool OpenDocumentOnEachElement => true;
    protected override Client LoadEntity(IEditHisto edit) => null;
    protected override bool UpdateEditToDatabase(IEditHistoView edit) => true;
}

/// <summary>The mail merge of Open XML letters, one group, no Word: saved as .docx files.</summary>
public sealed class PublipostageOpenXml : BaseOfficeMonoGroupPublipostage<Client>
{
    public PublipostageOpenXml(string modele) : base(new GroupeLettres(new LettreOpenXml(modele))) { }
    public void Ajouter(params Client[] clients) { foreach (var c in clients) this.InternalAjouterElement(c); this.SelectAll(); }
    public override bool CanEditMasse => true;
    public override bool CanEditPonctuelle => true;
    public override bool CanEditRelance => false;
    public override bool CanSuiviReponse => false;
    protected override bool AllowChooseDocuments => false;
    protected override bool OpenDocumentOnEachElement => true;
    protected override Client LoadEntity(IEditHisto edit) => null;
    protected override bool UpdateEditToDatabase(IEditHistoView edit) => true;
    protected override string SaveFileWordExtension(Client item) => "docx";
}
