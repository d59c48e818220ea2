/*
 * Saves an edit-history record with one follow-up entry. It then checks that a copy of the record,
 * the follow-up read back from that copy, and a view built on the record all carry the saved
 * values.
 */
using GallaTor.Objets.Editions;
using Xunit;

namespace GallaTor.Tests.Editions;

public class HistoriqueTests
{
    [Fact]
    public void EditHistorySuiviAndViewRoundTripThroughSerialization()
    {
        var histo = new Histo { CodeExterne = "Hamon", CodeModele = 7, TypeEdition = ModeEdition.Masse, ExternalLink = new Lien() };
        histo.AddSuivi(new HistoSuivi { Rang = 0, DateHeureEdition = new DateTime(2026, 3, 2, 10, 30, 0), SuiviReponse = true });
        Assert.True(histo.SaveToDatabase());

        var copie = (Histo)histo.GetCopy();
        var suivi = (HistoSuivi)copie.GetSuivi(0);
        var vue = (HistoVue)new HistoVue(histo).GetCopy();

        Assert.Equal(("Hamon", 7, ModeEdition.Masse, histo.Id), (copie.CodeExterne, copie.CodeModele, copie.TypeEdition, copie.Id));
        // The follow-up read from the copy is expected to point back to the saved record, because
        // its CodeEditHisto equals the record's Id.
        Assert.Equal((histo.Id, (byte)0, new DateTime(2026, 3, 2, 10, 30, 0), true), (suivi.CodeEditHisto, suivi.Rang, suivi.DateHeureEdition, suivi.SuiviReponse));
        Assert.Equal(("Hamon", (byte)0, new DateTime(2026, 3, 2, 10, 30, 0)), (vue.CodeExterne, vue.Rang, vue.DateHeureEdition));
    }
}
