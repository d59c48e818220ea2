/*
 * Supplies, in test code, what a program gives the editions framework for a mail merge. It defines
 * a customer, a one-page letter report, a document that fills the letter from the customer, and a
 * group of such documents that creates edit history. It also defines the history, follow-up and
 * view entities, several mail merges, a catalogue, a screen wrapper, and a print window that
 * answers the printer and options requests. Saving a Histo appends it to the static Table and then
 * saves each follow-up stamped with the history's id. The shared journal records each document
 * opening and closing.
 */
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Runtime.Serialization;
using GallaTor.Data;
using GallaTor.Objets.Core;
using GallaTor.Objets.Editions;
using GallaTor.UI.Core;

namespace GallaTor.Tests.Editions;

// A program's mail merge, as it would write it: its customer, its letter (état), the document and
// group that carry the letter, the mail merge itself and its edit history (kept in a list that
// stands for the program's table).

[Serializable]
public sealed class Client : DataEntity
{
    /// <summary>
    /// Nom is also the identity. LoadEntity finds customers by comparing Nom with an edit's
    /// CodeExterne and takes the first match, so duplicate names make the lookup ambiguous.
    /// </summary>
    public Client(string nom) => Nom = nom;
    public string Nom { get; }
    public override string TypeEntiteMetier => "Client";
    public override string IdentiteEntiteMetier => Nom;
    protected override DataRow ReloadDataRow => null;
    protected override void FillEntityFromDataRow(DataRow dRow, int rowPosition) { }
}

public sealed class LettreEtat : BaseEtat
{
    public LettreEtat(string objet) : base(objet, false, 30f, new Margins(50, 50, 50, 50), null, 1) => Objet = objet;
    public string Objet { get; }
    public string Texte { get; set; }
    /// <summary>
    /// The letter is printable only after EtatBeginWriteData has set Texte; EtatResetWrittenData
    /// sets it back to null.
    /// </summary>
    protected override bool CheckDataIsValid() => Texte != null;
    protected override int InternalCalculNombrePages(EtatPrintPageEventArgs e) => 1;
    protected override void OnDocumentBeginPrint(PrintEventArgs e) { }
    protected override void OnDocumentQueryPageSettings(QueryPageSettingsEventArgs e) { }
    protected override void OnDocumentPrintPage(EtatPrintPageEventArgs e)
    {
        using var font = new Font("Arial", 12);
        this.DrawString(Objet + " " + Texte, font, Brushes.Black, new PointF(0, 0));
        // The run mark lets WaitForPrintedFiles tell this run's PDFs from other jobs in the queue.
        this.DrawString(EditionsHost.Marque, font, Brushes.Black, new PointF(0, 40));
    }
    protected override void OnDocumentEndPrint(PrintEventArgs e) { }
}

public sealed class LettreDocument : BaseEtatDocument<Client>
{
    private readonly string _objet;

    public LettreDocument(string objet, List<string> journal = null) : base(1)
    {
        _objet = objet;
        // The journal is optional: documents built with null, as in the archive and notice merges,
        // log nothing.
        this.DocumentOpened += (s, e) => journal?.Add("ouvert");
        this.DocumentClosed += (s, e) => journal?.Add("fermé");
        this.InitializingEtat += (s, e) => e.Etat = new LettreEtat(objet);
        this.EtatBeginWriteData += (s, e) =>
        {
            ((LettreEtat)e.Etat).Texte = e.DataEntity.Nom + (e.EditHisto != null ? " relance" : e.EditHistoView != null ? " duplicata" : "");
            e.Handled = true;
        };
        this.EtatResetWrittenData += (s, e) => { ((LettreEtat)e.Etat).Texte = null; e.Handled = true; };
    }

    public override string Description => _objet;
}

public sealed class GroupeCourrier : BaseGroupeDocument<Client>
{
    /// <summary>
    /// Each subject gives one LettreDocument sharing the journal; with no subjects the group holds
    /// no documents.
    /// </summary>
    public GroupeCourrier(List<string> journal, params string[] objets) : base(SuiviBehaviour.SelonChoixUtilisateur)
    {
        foreach (var objet in objets) this.AddDocument(new LettreDocument(objet, journal));
    }

    public override int CodeModele => 7;
    public override string Titre => "Courrier";
    public override bool ShowInList => true;
    public override bool HasReedition => true;
    protected override bool CanHistoriseEdition => true;

    /// <summary>
    /// A new history is keyed by the customer name and starts with one follow-up of rank 0 stamped
    /// with the current time.
    /// </summary>
    protected override IEditHisto CreateEditionInitiale(Client entity, ModeEdition modeEdition, bool suiviReponse)
    {
        var histo = new Histo { CodeExterne = entity.Nom, CodeModele = CodeModele, TypeEdition = modeEdition, ExternalLink = new Lien() };
        histo.AddSuivi(new HistoSuivi { Rang = 0, DateHeureEdition = DateTime.Now, SuiviReponse = suiviReponse });
        return histo;
    }

    /// <summary>
    /// A follow-up reuses the original history object unchanged instead of creating a new one.
    /// </summary>
    protected override IEditHisto CreateEditionRelance(IEditHisto edit, bool suiviReponse) => edit;
}

[Serializable]
public sealed class Lien : BaseEditLinkedObject
{
    public Lien() : base(0, 0) { }
    private Lien(SerializationInfo info, StreamingContext context) : base(info, context) { }
}

[Serializable]
public sealed class Histo : BaseEditHisto
{
    /// <summary>The program's table of edit history.</summary>
    public static readonly List<Histo> Table = new();

    public Histo() { }
    private Histo(SerializationInfo info, StreamingContext context) : base(info, context) { }
    public override string TypeEntiteMetier => "Edition";
    public override string IdentiteEntiteMetier => CodeExterne;
    protected override DataRow ReloadDataRow => null;
    protected override DBWorker UpdateDataWorker => null;
    protected override BaseModeleEdition GiveModele(int idModele) => null;

    /// <summary>
    /// Loading follow-ups installs an empty collection between the begin and end calls, so a
    /// reloaded history has no follow-ups.
    /// </summary>
    protected override void LoadRelatedSuivis()
    {
        this.BeginLoadingSuivi();
        this.InternalSetSuivis(new Suivis());
        this.EndLoadingSuivi();
    }

    protected override bool InternalSaveEntityToDatabase(string mode)
    {
        // The lock pairs each Add with the Count read after it when saves run on several threads;
        // the first history saved passes 1.
        lock (Table)
        {
            Table.Add(this);
            this.ProcessDatabaseUpdateResult(true, Table.Count);
        }
        foreach (HistoSuivi suivi in this.Suivis)
        {
            // This must be set before the follow-up's own save, because that save derives its
            // value from CodeEditHisto. The first failing follow-up stops the loop and returns
            // false, and the earlier saves stand.
            suivi.CodeEditHisto = this.Id;
            if (!suivi.SaveToDatabase()) return false;
        }
        return true;
    }
}

[Serializable]
public sealed class Suivis : BaseUpdatableDataEntityCollection<HistoSuivi>
{
    public Suivis() { }
    private Suivis(SerializationInfo info, StreamingContext context) : base(info, context) { }
    protected override DBWorker UpdateDataWorker => null;
}

[Serializable]
public sealed class HistoVue : BaseEditHistoView
{
    public HistoVue(Histo histo) : base(histo, 0) { }
    private HistoVue(SerializationInfo info, StreamingContext context) : base(info, context) { }
    public override string IdentifiantTiers => CodeExterne;
    public override string DenominationTiers => CodeExterne;
    public override string DenominationCourteTiers => CodeExterne;
    public override string CommuneTiers => "";
    public override string TypeEntiteMetier => "Edition";
    public override string IdentiteEntiteMetier => CodeExterne;
    protected override DataRow ReloadDataRow => null;
    protected override void FillEntityFromDataRow(DataRow dRow, int rowPosition) { }
    protected override DBWorker UpdateDataWorker => null;
    protected override bool InternalSaveEntityToDatabase(string mode) => false;
}

[Serializable]
public sealed class HistoSuivi : BaseEditHistoSuivi
{
    public HistoSuivi() { }
    private HistoSuivi(SerializationInfo info, StreamingContext context) : base(info, context) { }
    protected override byte LoadRangMaximum() => 3;
    protected override DataRow ReloadDataRow => null;
    protected override DBWorker UpdateDataWorker => null;
    protected override bool InternalSaveEntityToDatabase(string mode)
    {
        // The value is CodeEditHisto * 10 + Rang. For example, history 2 gives 20 at rank 0 and 23
        // at rank 3; with ranks up to 3 the values never collide.
        this.ProcessDatabaseUpdateResult(true, this.CodeEditHisto * 10 + this.Rang);
        return true;
    }
}

public class PublipostageCourrier : BasePublipostage<Client>
{
    /// <summary>
    /// Every customer handed to the framework is kept here so that LoadEntity can find it again
    /// from an edit.
    /// </summary>
    private readonly List<Client> _clients = new();

    /// <summary>
    /// Each LoadingGroupeDocuments adds a fresh GroupeCourrier built from the constructor's
    /// subjects and sharing Journal.
    /// </summary>
    public PublipostageCourrier(params string[] objets) =>
        this.LoadingGroupeDocuments += (s, e) => e.Groupes.Add(new GroupeCourrier(Journal, objets));

    /// <summary>What the documents went through.</summary>
    public List<string> Journal { get; } = new();

    /// <summary>
    /// The customer is stored before the framework call, so LoadEntity can already resolve it
    /// during that call.
    /// </summary>
    public void Ajouter(Client client)
    {
        _clients.Add(client);
        this.InternalAjouterElement(client);
    }

    public void AjouterRelance(IEditHisto edit) => this.InternalAjouterElementRelance(edit);

    public void Rechercher(params Client[] clients)
    {
        _clients.AddRange(clients);
        this.InternalRechercheMasseResult(clients);
    }

    public override bool HasReedition => true;
    public override int CodeModele => 7;
    public override bool ShowInList => true;
    public override string Titre => "Courrier";
    public override bool CanEditMasse => true;
    public override bool CanEditPonctuelle => true;
    public override bool CanEditRelance => true;
    public override bool CanSuiviReponse => false;
    protected override bool AllowChooseDocuments => true;
    /// <summary>
    /// Returns null when no stored customer has that name.
    /// </summary>
    protected override Client LoadEntity(IEditHisto edit) => _clients.Find(c => c.Nom == edit.CodeExterne);
    /// <summary>
    /// Reports success without writing anything.
    /// </summary>
    protected override bool UpdateEditToDatabase(IEditHistoView edit) => true;
}

// The program's editions, as its catalogue finds them: two mail merges, a mono-group one and an archive.
public sealed class CourrierFacture : PublipostageCourrier
{
    public CourrierFacture() : base("Facture") { }
    public CourrierFacture(GallaTor.Objets.References.Annee an) : this() => An = an;
    public GallaTor.Objets.References.Annee An { get; }
    public override int CodeModele => 8;
}

public sealed class CourrierRappel : PublipostageCourrier
{
    /// <summary>
    /// No subjects are passed, so this mail merge's group has no documents.
    /// </summary>
    public override int CodeModele => 10;
}

public sealed class PublipostageAvis : BaseMonoGroupPublipostage<Client>
{
    /// <summary>
    /// A single fixed group whose one "Avis" document has no journal.
    /// </summary>
    public PublipostageAvis() : base(new GroupeCourrier(null, "Avis")) { }
    public void Ajouter(Client client) => this.InternalAjouterElement(client);
    public override bool CanEditMasse => true;
    public override bool CanEditPonctuelle => true;
    public override bool CanEditRelance => false;
    public override bool CanSuiviReponse => false;
    protected override bool AllowChooseDocuments => false;
    protected override Client LoadEntity(IEditHisto edit) => null;
    protected override bool UpdateEditToDatabase(IEditHistoView edit) => true;
}

public sealed class ArchiveCourrier : BaseArchivePublipostage<Client>
{
    public ArchiveCourrier() => this.LoadingGroupeDocuments += (s, e) => e.Groupes.Add(new GroupeCourrier(null, "Archive"));
    public void Ajouter(Client client) => this.InternalAjouterElement(client);
    public override int CodeModele => 9;
    public override string Titre => "Archive";
    protected override Client LoadEntity(IEditHisto edit) => null;
    protected override bool UpdateEditToDatabase(IEditHistoView edit) => true;
}

public sealed class CatalogueCourrier : BaseEditionsCatalogue<BaseModeleEdition>
{
    public CatalogueCourrier()
        : base(typeof(CatalogueCourrier).Assembly, false, typeof(PublipostageCourrier), typeof(BaseMonoGroupPublipostage<Client>), typeof(BaseArchivePublipostage<Client>))
    {
    }

    /// <summary>
    /// InternalLoadEditions only runs when Charger is called, not from the constructor.
    /// </summary>
    public void Charger() => this.InternalLoadEditions();
    /// <summary>
    /// The cast throws InvalidCastException for an object that does not implement ICapaciteEdition.
    /// </summary>
    protected override BaseModeleEdition InstancierModele(object publipostage) => new BaseModeleEdition((ICapaciteEdition)publipostage);
}

/// <summary>The program's mail merge screen.</summary>
public sealed class EcranCourrier : BasePublipostageUIWorker
{
    /// <summary>
    /// Charger must run before Imprimer or Publipostage is used.
    /// </summary>
    public void Charger(BaseModeleEdition modele, GallaTor.Objets.References.Annee an) => this.InternalLoadPublipostage(modele, an);
    public IBasePublipostage Publipostage => this.InternalPublipostage;
    public void Imprimer() => this.InternalPrint();
}

/// <summary>The program's window answering the mail merge: the printer, and the documents to print.</summary>
public sealed class FenetreImpression : IUserChoosePrinter, IUserCheckOptions
{
    /// <summary>
    /// Every printer or options request is logged in Demandes and answered by this window.
    /// </summary>
    public FenetreImpression(IUserInterfaceComplientEvents publipostage)
    {
        publipostage.ParentRequireChoosePrinterUI += (s, e) => { Demandes.Add("imprimante"); e.SetReponse(this); };
        publipostage.ParentRequireChooseOptionsUI += (s, e) =>
        {
            Demandes.Add("documents");
            Elements = e.Elements;
            // Every element is checked except those whose Libelle is in Decoches, so a test
            // unchecks documents by label before printing.
            foreach (UserCheckElement element in Elements) element.Checked = !Decoches.Contains(element.Libelle);
            e.SetReponse(this);
        };
    }

    public List<string> Demandes { get; } = new();
    public List<string> Decoches { get; } = new();
    public string OldPrinter => null;
    /// <summary>
    /// The answers are fixed: the "PDF" printer, no cancel and no message.
    /// </summary>
    public string NewPrinter => "PDF";
    public bool CancelPrint => false;
    public string Message => "";
    public string Titre => "";
    public UserCheckElementCollection Elements { get; private set; }
    public bool Cancel => false;
}
