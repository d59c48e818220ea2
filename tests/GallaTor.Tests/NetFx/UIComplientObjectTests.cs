/*
 * Checks that a business object passes its cursor, status, progress bar, printer, option and
 * preview requests to the window subscribed to it, in the order it raises them. Fenetre subscribes
 * to every request in its constructor. Plain requests are written to a list, the printer and
 * option requests are answered with the window itself, and the preview is handled when a document
 * is present. The test then reads the answers back from the event arguments the object kept.
 */
using System.Drawing.Printing;
using GallaTor.UI.Core;
using Xunit;

namespace GallaTor.Tests.NetFx;

public class UIComplientObjectTests
{
    /// <summary>Objet métier d'un programme qui demande à son interface.</summary>
    private sealed class Traitement : UIComplientObject
    {
        /// <summary>
        /// The event arguments are kept as fields so the test can read the window's answers after
        /// Executer.
        /// </summary>
        public ChoosePrinterEventArgs Imprimante = new();
        public ChooseOptionsEventArgs Options = new("Colonnes", "Choisir", new UserCheckElementCollection());
        public GdiPrintPreviewEventArgs Apercu = new(new PrintDocument());

        public void Executer()
        {
            ParentCursorSetHourglass();
            ParentStatusSetInfo(2, "Chargement", true);
            ParentProgressBarInitialize(10);
            ParentProgressBarSetValue(4);
            ParentChoosePrinterUI(Imprimante);
            ParentChooseOptionsUI(Options);
            ParentGdiPrintPreviewUI(Apercu);
            ParentProgressBarReset();
            ParentStatusClearInfo();
            ParentCursorSetDefaut();
        }
    }

    /// <summary>Fenêtre abonnée comme le ferait un formulaire.</summary>
    private sealed class Fenetre : IUserChoosePrinter, IUserCheckOptions
    {
        public readonly List<string> Recu = [];
        public string OldPrinter => "Ancienne";
        public string NewPrinter => "PDF";
        public bool CancelPrint => false;
        public string Message => "";
        public string Titre => "";
        public UserCheckElementCollection Elements { get; } = new() { { Guid.Empty, "Nom", true } };
        public bool Cancel => false;

        public Fenetre(IUserInterfaceComplientEvents objet)
        {
            objet.ParentRequireCursorSetHourglass += (s, e) => Recu.Add("sablier");
            objet.ParentRequireCursorSetDefaut += (s, e) => Recu.Add("pointeur");
            objet.ParentRequireStatusSetInfo += (s, e) => Recu.Add($"statut {e.IconIndex} {e.Message} {e.DoEvents}");
            objet.ParentRequireStatusClearInfo += (s, e) => Recu.Add("statut effacé");
            objet.ParentRequireProgressBarInitialize += (s, e) => Recu.Add($"max {e.Maximum}");
            objet.ParentRequireProgressBarSetValue += (s, e) => Recu.Add($"valeur {e.Valeur}");
            objet.ParentRequireProgressBarReset += (s, e) => Recu.Add("remise à zéro");
            // SetReponse copies the window's answer into the arguments. The test expects this to
            // mark them handled and to carry the window's new printer and checked elements.
            objet.ParentRequireChoosePrinterUI += (s, e) => e.SetReponse(this);
            objet.ParentRequireChooseOptionsUI += (s, e) => e.SetReponse(this);
            objet.ParentRequireGdiPrintPreviewUI += (s, e) => { Recu.Add("aperçu"); e.Handled = e.Document != null; };
        }
    }

    [Fact]
    public void ChaqueDemandeArriveALaFenetreAvecSesValeurs()
    {
        var traitement = new Traitement();
        var fenetre = new Fenetre(traitement);

        traitement.Executer();

        // The printer and option requests add nothing to the list, because their handlers only
        // answer.
        Assert.Equal(["sablier", "statut 2 Chargement True", "max 10", "valeur 4", "aperçu", "remise à zéro", "statut effacé", "pointeur"], fenetre.Recu);
        Assert.True(traitement.Imprimante.Handled);
        Assert.Equal("PDF", traitement.Imprimante.NewPrinter);
        Assert.True(traitement.Options.Handled);
        Assert.True(traitement.Options.Elements.GetChecked(Guid.Empty));
        Assert.True(traitement.Apercu.Handled);
    }
}
