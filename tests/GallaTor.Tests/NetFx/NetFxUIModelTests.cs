/*
 * Checks that a screen model raises its UI events in call order and that a handled print preview
 * comes back as true. ModeleEtat sets the hourglass, posts a status, asks for a preview and
 * restores the cursor. The test subscribes through the events interface and records each event.
 */
using System.Drawing.Printing;
using GallaTor.UI.Core;
using Xunit;

namespace GallaTor.Tests.NetFx;

public class NetFxUIModelTests
{
    /// <summary>Modèle d'un écran de programme qui fait imprimer un document.</summary>
    private sealed class ModeleEtat : NetFxUIModel
    {
        public bool Imprimer(PrintDocument document)
        {
            CursorSetHourglass();
            StatusSetInfo(1, "Aperçu de {0}", document.DocumentName);
            var apercu = new GdiPrintPreviewEventArgs(document);
            OnUIGdiPrintPreviewUI(apercu);
            CursorSetDefaut();
            // The result is whatever the subscriber set on the preview arguments.
            return apercu.Handled;
        }
    }

    [Fact]
    public void LeFormulaireAbonneRecoitChaqueDemandeAvecSesValeurs()
    {
        var modele = new ModeleEtat();
        IGdiUserInterfaceEvents vue = modele;
        var recu = new List<string>();
        vue.UICursorSetHourglass += (s, e) => recu.Add("sablier");
        vue.UIStatusSetInfo += (s, e) => recu.Add($"{e.IconIndex} {e.Message}");
        vue.UIGdiPrintPreviewUI += (s, e) => { recu.Add("aperçu " + e.Document.DocumentName); e.Handled = true; };
        vue.UICursorSetDefaut += (s, e) => recu.Add("pointeur");

        Assert.True(modele.Imprimer(new PrintDocument { DocumentName = "Facture" }));
        Assert.Equal(["sablier", "1 Aperçu de Facture", "aperçu Facture", "pointeur"], recu);
        // With no subscriber the preview is never marked handled, so the same call returns false.
        Assert.False(new ModeleEtat().Imprimer(new PrintDocument()));
    }
}
