/*
 * Repeats the calendar checks against the TimeDateHelpers versions of Semaine, Jour, Annee, Mois,
 * Periode and Duree: ISO weeks at year ends, Alsace-Moselle holidays and working days, and Duree
 * normalisation. It also checks finding a weekday within a week and listing a month's days.
 */
using GallaTor.TimeDateHelpers;
using Xunit;

namespace GallaTor.Tests.TimeDateHelpers;

public class CalendrierTests
{
    [Fact]
    public void WeeksFollowIsoNumberingAcrossTheYearEnd()
    {
        var semaine = new Semaine(new DateTime(2024, 12, 30));
        Assert.Equal("2025-W01", semaine.NotationISO);
        Assert.Equal(new DateTime(2024, 12, 30), new Semaine("2025-W01").PremierJour);
        Assert.Equal("2025-W01", new Jour(2025, 1, 1).Semaine.NotationISO);
        Assert.Equal("2020-W53", new Semaine(new DateTime(2021, 1, 1)).NotationISO);
        Assert.Equal(53, new Annee(2020).NombreSemaines);
        // Week 2025-W01 runs from Monday 30 December 2024 to Sunday 5 January 2025, so its
        // Thursday is 2 January.
        Assert.Equal(new DateTime(2025, 1, 2), semaine.GetDayOfWeek(DayOfWeek.Thursday));
    }

    [Fact]
    public void PublicHolidaysAndWorkingDaysDependOnAlsaceMoselle()
    {
        // 26 December is a holiday only in Alsace-Moselle. Christmas week therefore has 3 working
        // days with the default calendar, as in Alsace-Moselle, and 4 in the rest of France.
        var lendemainNoel = new DateTime(2024, 12, 26);
        Assert.True(Jour.EstJourFerie(lendemainNoel, TypeCalendrier.FranceAlsaceMoselle));
        Assert.False(Jour.EstJourFerie(lendemainNoel, TypeCalendrier.FranceHorsAlsaceMoselle));
        Assert.Equal(new DateTime(2024, 5, 20), new Annee(2024).LundiPentecote);

        var mai = new Mois(2024, 5);
        Assert.Equal(19, mai.NombreJoursOuvres);
        Assert.Equal(23, mai.NombreJoursOuvrables);
        Assert.Equal(3, new Semaine(new DateTime(2024, 12, 25)).NombreJoursOuvres);
        Assert.Equal(4, new Semaine(new DateTime(2024, 12, 25), TypeCalendrier.FranceHorsAlsaceMoselle).NombreJoursOuvres);
        Assert.Equal(3, new Periode(new DateTime(2024, 12, 23), new DateTime(2024, 12, 29)).NombreJoursOuvres);
        Assert.Equal(31, Jour.GetAllDaysOfMonth(mai).Count);
        // Listing a month's days refuses TypeCalendrier.None with an ArgumentException.
        Assert.Throws<ArgumentException>(() => Jour.GetAllDaysOfMonth(mai, TypeCalendrier.None));
    }

    [Fact]
    public void DurationsNormalizeTheirComponents()
    {
        var duree = new Duree(0, 25, 61, 0) - new Duree(new TimeSpan(1, 0, 0));
        Assert.Equal(new TimeSpan(1, 1, 1, 0), duree.Value);
        Assert.True((new Duree(0, 0, 0, 30) - new Duree(0, 0, 1, 0)).EstDureeNegative);
    }
}
