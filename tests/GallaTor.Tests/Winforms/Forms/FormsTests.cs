/*
 * Tests the Krypton forms as a program would use them. A BaseForm shows a model's status,
 * progress, cursor, query and reading in its status strip, and opens the printer and option
 * dialogs the model asks for. Print windows send one or several reports to the print queue and
 * show a preview. Further checks cover window placement, painting and the global Krypton palette.
 * Modal dialogs are answered through QuandOuverte, which must be armed before the call that opens
 * them.
 */
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using ComponentFactory.Krypton.Toolkit;
using GallaTor.Data;
using GallaTor.Objets.Editions;
using GallaTor.Objets.Security;
using GallaTor.Tests.Editions;
using GallaTor.UI.Core;
using GallaTor.Winforms.Core;
using GallaTor.Winforms.Krypton;
using GallaTor.Winforms.Krypton.Forms;
using Xunit;

namespace GallaTor.Tests.Winforms.Forms;

[Collection("Impression")]
public class FormsTests
{
    /// <summary>Modèle de l'écran des factures d'un programme.</summary>
    private sealed class ModeleFactures : NetFxUIModel
    {
        public void Charger()
        {
            CursorSetHourglass();
            // Passes an icon and a format string with its argument. The window is expected to show
            // the formatted text together with an image.
            StatusSetInfo(FormIcons.Sablier, "Chargement de {0} factures", 10);
            ProgressBarInitialize(10);
            ProgressBarSetValue(4);
        }

        /// <summary>
        /// Expected to hide the bar, clear the status text and image, and restore the default
        /// cursor.
        /// </summary>
        public void Terminer() => ResetAllStatusInfo();

        /// <summary>Relaie la requête puis la lecture de son travailleur (trois lignes).</summary>
        public void Lire(Action pendantRequete, Action pendantLecture)
        {
            var id = Guid.NewGuid();
            // One id ties the query and the reading together.
            OnBeginExecQuery(new BeginExecQueryEventArgs(null, id));
            pendantRequete();
            OnEndExecQuery(new EndExecQueryEventArgs(id));
            OnBeginLoadData(new BeginLoadDataEventArgs(3, id));
            OnDataLoading(new DataLoadingEventArgs(2, 3, id));
            // This progress event carries a different id, and the test expects the bar to stay at
            // 2/3, so the window ignores progress belonging to another query.
            OnDataLoading(new DataLoadingEventArgs(3, 3, Guid.NewGuid()));
            pendantLecture();
            OnEndLoadData(new EndLoadDataEventArgs(id));
        }

        public ChoosePrinterEventArgs ChoisirImprimante()
        {
            var e = new ChoosePrinterEventArgs();
            // By the time this returns, the window has run the modal dialog and filled e, which
            // the caller then reads.
            OnUIChoosePrinterUI(e);
            return e;
        }

        public ChooseOptionsEventArgs ChoisirColonnes(UserCheckElementCollection colonnes)
        {
            var e = new ChooseOptionsEventArgs("Colonnes", "Colonnes à imprimer", colonnes);
            OnUIChooseOptionsUI(e);
            return e;
        }
    }

    /// <summary>Fenêtre des factures d'un programme, branchée sur son modèle.</summary>
    private sealed class FenetreFactures : BaseForm
    {
        public FenetreFactures(ModeleFactures modele)
        {
            Name = "FenetreFactures";
            // Turns on the status strip whose items Statut reads. The form's Name is what the
            // StatusFormName item displays.
            ShowStatusStrip = true;
            ConnectBaseFormEvents(modele);
        }

        /// <summary>
        /// Single throws unless the form has exactly one StatusStrip; the item is then looked up by
        /// its name.
        /// </summary>
        public ToolStripItem Statut(string nom) => Controls.OfType<StatusStrip>().Single().Items[nom];
    }

    /// <summary>Fenêtre d'impression du rapport des ventes d'un programme.</summary>
    private sealed class ImpressionVentes : BasePrintEtat
    {
        public ImpressionVentes() : base("Ventes", true, false, ModeTraitementEtat.Unitaire) { }

        protected override BaseEtat InitializeEtat() => new RapportVentes(false, Imprimante);
    }

    /// <summary>Fenêtre d'impression des lettres aux clients d'un programme (plusieurs états).</summary>
    private sealed class ImpressionLettres : BasePrintEtat
    {
        public ImpressionLettres() : base("Lettres", false, false, ModeTraitementEtat.Multiples) { }

        protected override BaseEtat InitializeEtat() => new LettresClients("Martin", "Durand");
    }

    private static T AvecUtilisateur<T>(Func<T> action)
    {
        var avant = Thread.CurrentPrincipal;
        // Wraps the test user through BaseUser.GetPrincipal before placing it on the thread.
        Thread.CurrentPrincipal = BaseUser.GetPrincipal(new CoreTests.Utilisateur());
        try { return action(); }
        finally { Thread.CurrentPrincipal = avant; }
    }

    /// <summary>Agit dans la fenêtre modale de type <typeparamref name="T"/> dès qu'elle s'ouvre.</summary>
    private static void QuandOuverte<T>(Action<T> action) where T : Form
    {
        // A Winforms timer ticks on the UI thread's message loop, so it keeps running while a
        // modal dialog blocks the test. Every 200 ms it looks for a visible open form of type T.
        var timer = new System.Windows.Forms.Timer { Interval = 200 };
        timer.Tick += (s, e) =>
        {
            var f = Application.OpenForms.OfType<T>().FirstOrDefault();
            if (f == null || !f.Visible)
                return;
            // Disposed before acting, so the action runs only once and a dialog opened later isn't
            // touched.
            timer.Dispose();
            action(f);
        };
        timer.Start();
    }

    /// <summary>
    /// Searches all nested controls. Single makes the test fail if the name is missing or appears
    /// more than once.
    /// </summary>
    private static T Controle<T>(Form f, string nom) where T : Control => (T)f.Controls.Find(nom, true).Single();

    /// <summary>Fenêtre d'un programme que le test fait peindre.</summary>
    private sealed class FenetrePeinte : SimpleBaseForm
    {
        /// <summary>
        /// Exposes the protected OnPaint so the test can paint into a bitmap.
        /// </summary>
        public void Peindre(PaintEventArgs e) => OnPaint(e);
    }

    /// <summary>
    /// Integer centre in screen coordinates: Left 20 and Width 301 give 20 + 150 = 170.
    /// </summary>
    private static Point Centre(Form f) => new Point(f.Left + f.Width / 2, f.Top + f.Height / 2);

    [Fact]
    public void LaFenetreAfficheLEtatDuModeleEtLitLesDroitsDeLUtilisateur()
    {
        var modele = new ModeleFactures();
        using var fenetre = new FenetreFactures(modele);
        fenetre.Show(InitialFormPosition.Center);
        modele.Charger();
        Application.DoEvents();

        var zone = SystemInformation.WorkingArea;
        // DesktopLocation is measured from the working area, so centring is (area − window) / 2 on
        // each axis. For example, a 1000×700 area and a 400×300 window give (300, 200).
        Assert.Equal(new Point((zone.Width - fenetre.Width) / 2, (zone.Height - fenetre.Height) / 2), fenetre.DesktopLocation);
        Assert.Equal("FenetreFactures", fenetre.Statut("StatusFormName").Text);
        Assert.Contains("Chargement de 10 factures", fenetre.Statut("StatusInfo").Text);
        Assert.NotNull(fenetre.Statut("StatusInfo").Image);
        var barre = (ToolStripProgressBar)fenetre.Statut("StatusPrgBar");
        Assert.Equal((true, 4, 10), (barre.Visible, barre.Value, barre.Maximum));
        Assert.Same(Cursors.WaitCursor, fenetre.Cursor);

        modele.Terminer();
        Assert.Equal((false, "", null), (barre.Visible, fenetre.Statut("StatusInfo").Text, fenetre.Statut("StatusInfo").Image));
        Assert.Same(Cursors.Default, fenetre.Cursor);

        Assert.Equal((true, false), AvecUtilisateur(() =>
            (fenetre.IsGranted("FACT", TypeAutorisation.Visualisation), fenetre.IsGranted("FACT", TypeAutorisation.Suppression))));
        Assert.False(fenetre.IsGranted("FACT", TypeAutorisation.Visualisation));
    }

    [Fact]
    public void LaFenetreSuitLaRequeteEtLaLectureDuModele()
    {
        var modele = new ModeleFactures();
        using var fenetre = new FenetreFactures(modele);
        fenetre.Show(InitialFormPosition.Center);
        var barre = (ToolStripProgressBar)fenetre.Statut("StatusPrgBar");
        var vu = new List<string>();

        modele.Lire(() => vu.Add("requête " + (fenetre.Cursor == Cursors.WaitCursor)),
                    () => vu.Add($"lecture {barre.Visible} {barre.Value}/{barre.Maximum}"));

        // The first callback sees the wait cursor during the query. The second sees the bar
        // visible at 2 of 3, the last step of this query.
        Assert.Equal(new[] { "requête True", "lecture True 2/3" }, vu);
        // EndLoadData is expected to hide the bar and clear the wait cursor.
        Assert.Equal((false, false), (barre.Visible, fenetre.Cursor == Cursors.WaitCursor));
    }

    [Fact]
    public void LaFenetreOuvreLesChoixDImprimanteEtDOptionsDemandesParLeModele()
    {
        var modele = new ModeleFactures();
        using var fenetre = new FenetreFactures(modele);
        fenetre.Show(InitialFormPosition.Defaut);
        fenetre.SetDesktopLocation(20, 20);
        Point centreDialogue = Point.Empty;
        // Armed before ChoisirImprimante, whose dialog is modal. The handler records the dialog's
        // centre, picks PDF and confirms.
        QuandOuverte<ChoosePrinterDialog>(d =>
        {
            centreDialogue = Centre(d);
            Controle<KryptonComboBox>(d, "cmbPrinter").Text = "PDF";
            Controle<KryptonButton>(d, "btnOK").PerformClick();
        });

        var imprimante = modele.ChoisirImprimante();

        Assert.Equal(("PDF", false), (imprimante.NewPrinter, imprimante.CancelPrint));
        // The dialog's centre must be within one pixel of the window's on each axis, which allows
        // for the integer halving in Centre.
        Assert.True(Math.Abs(centreDialogue.X - Centre(fenetre).X) <= 1 && Math.Abs(centreDialogue.Y - Centre(fenetre).Y) <= 1);

        var colonnes = new UserCheckElementCollection { new UserCheckElement(Guid.NewGuid(), "Montant", true), new UserCheckElement(Guid.NewGuid(), "Date", false) };
        QuandOuverte<ChooseOptionsDialog>(d =>
        {
            var liste = Controle<KryptonCheckedListBox>(d, "cklOptions");
            // Montant starts checked and Date unchecked. Both are flipped, so the returned
            // elements read false, true.
            liste.SetItemChecked(0, false);
            liste.SetItemChecked(1, true);
            Controle<KryptonButton>(d, "btnOK").PerformClick();
        });

        var options = modele.ChoisirColonnes(colonnes);

        Assert.False(options.Cancel);
        Assert.Equal(new[] { false, true }, options.Elements.Cast<UserCheckElement>().Select(c => c.Checked));
    }

    [Fact]
    public void LaFenetreDImpressionImprimeSurLaFileCupsEtMontreLApercu()
    {
        using var fenetre = new ImpressionVentes();
        fenetre.Show();
        Application.DoEvents();
        // The printer list is expected to start on the PDF queue.
        Assert.Equal("PDF", Controle<KryptonComboBox>(fenetre, "cmbPrinter").Text);
        // Jobs completed before the click are passed to the wait, so only the newly printed file
        // counts; Assert.Single requires exactly one.
        var avant = EditionsHost.CompletedJobs();
        Controle<KryptonButton>(fenetre, "btnPrint").PerformClick();

        var fichiers = EditionsHost.WaitForPrintedFiles(avant, 1);
        Assert.Contains("Ventes page 2", EditionsHost.PdfText(Assert.Single(fichiers)));

        bool apercu = false;
        // The preview is modal, so the handler closes it to let PerformClick return, and records
        // that it opened.
        QuandOuverte<PrintPreviewDialog>(d => { apercu = true; d.Close(); });
        Controle<KryptonButton>(fenetre, "btnApercu").PerformClick();
        Assert.True(apercu);
    }

    [Fact]
    public void LaFenetreDImpressionDePlusieursEtatsImprimeTout()
    {
        using var fenetre = new ImpressionLettres();
        fenetre.Show();
        Application.DoEvents();
        // With several reports the single-print button is hidden. Printing all must give one file
        // per client.
        Assert.False(Controle<KryptonButton>(fenetre, "btnPrint").Visible);
        var avant = EditionsHost.CompletedJobs();
        Controle<KryptonButton>(fenetre, "btnPrintAll").PerformClick();

        var textes = EditionsHost.WaitForPrintedFiles(avant, 2).Select(EditionsHost.PdfText).ToList();
        Assert.Contains(textes, t => t.Contains("Cher client Martin"));
        Assert.Contains(textes, t => t.Contains("Cher client Durand"));
    }

    [Fact]
    public void UneFenetreSeCentreSurSaProprietaireEtChangeLeModeGlobal()
    {
        using var proprietaire = new SimpleBaseForm { Width = 600, Height = 400 };
        proprietaire.Show(InitialFormPosition.Defaut);
        // The owner is 600×400, so its centre is its Left + 300 and Top + 200. The 200×100
        // window's Left and Top must therefore be the owner's plus 200 and plus 150.
        proprietaire.SetDesktopLocation(40, 30);
        using var fenetre = new SimpleBaseForm { Width = 200, Height = 100 };

        fenetre.Show(InitialFormPosition.CenterParent, proprietaire);
        Application.DoEvents();

        Assert.Same(proprietaire, fenetre.Owner);
        Assert.Equal(Centre(proprietaire), Centre(fenetre));

        using var principale = new SimpleBaseForm { IsMdiContainer = true, Width = 800, Height = 600 };
        principale.Show(InitialFormPosition.Defaut);
        using var enfant = new FenetrePeinte { Width = 200, Height = 100, MdiParent = principale };
        enfant.Show(InitialFormPosition.CenterMdi);
        // The child is centred in the parent's client area: a client width of 784 would put the
        // 200-wide child at 292.
        Assert.Equal((principale.ClientRectangle.Width - 200) / 2, enfant.Left);
        enfant.Paint += (s, e) => e.Graphics.FillRectangle(Brushes.Red, 0, 0, 2, 2);
        using var image = new Bitmap(4, 4);
        // Calling OnPaint must still raise Paint. The handler fills the top-left 2×2 pixels of the
        // bitmap red.
        using (var g = Graphics.FromImage(image)) enfant.Peindre(new PaintEventArgs(g, new Rectangle(0, 0, 4, 4)));
        Assert.Equal(Color.Red.ToArgb(), image.GetPixel(0, 0).ToArgb());
#pragma warning disable CS0618 // la surcharge obsolète reste offerte aux programmes
        using var ancienne = new SimpleBaseForm { Width = 200, Height = 100 };
        // Given an MDI container, the obsolete overload is expected to make it the form's
        // MdiParent.
        ancienne.Show(principale);
#pragma warning restore CS0618
        Assert.Same(principale, ancienne.MdiParent);

        // KryptonMode acts globally: setting it on one form changes the shared mode and the global
        // palette.
        fenetre.KryptonMode = KryptonConfigurationMode.Office2007Black;
        Assert.Equal(KryptonConfigurationMode.Office2007Black, KryptonConfigurationManager.Mode);
        Assert.Same(KryptonManager.PaletteOffice2007Black, KryptonManager.CurrentGlobalPalette);
        // Setting it back to the default, which maps to the Office 2007 blue palette, keeps the
        // changed global palette from reaching later tests.
        fenetre.KryptonMode = KryptonConfigurationMode.KryptonDefaultMode;
        Assert.Same(KryptonManager.PaletteOffice2007Blue, KryptonManager.CurrentGlobalPalette);
    }
}
