/*
 * Exercises the calendar reference types: ISO week numbering across year ends, French public
 * holidays that differ between the Alsace-Moselle calendar and the rest of France, working-day
 * counts over months, periods and weeks, normalisation of Duree components, and copies plus binary
 * serialization round trips. RoundTrip is internal and static, and EntityTests reuses it for
 * entities and collections.
 */
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using GallaTor.Objets.References;
using Xunit;

namespace GallaTor.Tests.Objets;

public class CalendrierTests
{
    [Fact]
    public void WeeksFollowIsoNumberingAcrossTheYearEnd()
    {
        // Monday 30 December 2024 belongs to the week whose Thursday is 2 January 2025, so ISO
        // puts the whole week in 2025-W01, ending on Sunday 5 January.
        var semaine = new Semaine(new DateTime(2024, 12, 30));
        Assert.Equal("2025-W01", semaine.NotationISO);
        Assert.Equal(new DateTime(2025, 1, 5), semaine.DernierJour);
        Assert.Equal(new DateTime(2024, 12, 30), new Semaine("2025-W01").PremierJour);
        Assert.Equal("2025-W01", new Jour(2024, 12, 31).Semaine.NotationISO);
        // Friday 1 January 2021 falls in the week whose Thursday is 31 December 2020, which makes
        // it the last week of 2020; that year has 53 weeks because it is a leap year that began on
        // a Wednesday.
        Assert.Equal("2020-W53", new Semaine(new DateTime(2021, 1, 1)).NotationISO);
        Assert.Equal(53, new Annee(2020).NombreSemaines);
    }

    [Fact]
    public void PublicHolidaysDependOnAlsaceMoselle()
    {
        // Easter 2024 is on 31 March, so Good Friday is 29 March and is a holiday only in the
        // Alsace-Moselle calendar; Whit Monday, 20 May, is a holiday in the rest of France as
        // well.
        var vendrediSaint = new DateTime(2024, 3, 29);
        Assert.True(Jour.EstJourFerie(vendrediSaint, TypeCalendrier.FranceAlsaceMoselle));
        Assert.False(Jour.EstJourFerie(vendrediSaint, TypeCalendrier.FranceHorsAlsaceMoselle));
        Assert.True(Jour.EstJourFerie(new DateTime(2024, 5, 20), TypeCalendrier.FranceHorsAlsaceMoselle));
        Assert.Equal(new DateTime(2024, 3, 31), new Annee(2024).Paques);
        // NonDefini is refused when the holiday set is built, so a calendar type has to be chosen
        // before holidays can be computed.
        Assert.Throws<ArgumentException>(() => new JoursFeriesSet(new Annee(2024), TypeCalendrier.NonDefini));
    }

    [Fact]
    public void MonthsPeriodsAndWeeksCountWorkingDays()
    {
        // Mai 2024 : 1er, 8, 9 (Ascension) et 20 (Pentecôte) fériés en semaine.
        var mai = new Mois(2024, 5);
        Assert.Equal(31, mai.NombreJours);
        // May 2024 starts on a Wednesday and has 23 weekdays; removing the four holidays leaves 19
        // working days. Monday to Saturday gives 27 days, because there are four Saturdays, and
        // removing the holidays leaves 23.
        Assert.Equal(19, mai.NombreJoursOuvres);
        Assert.Equal(23, mai.NombreJoursOuvrables);
        Assert.Equal(new DateTime(2024, 5, 31), mai.DernierJour);

        // Monday 23 to Sunday 29 December 2024 holds five weekdays. Without a calendar argument
        // both 25 and 26 December are removed, leaving 3, the Alsace-Moselle result; the
        // rest-of-France calendar removes only Christmas, leaving 4.
        var periode = new Periode(new DateTime(2024, 12, 23), new DateTime(2024, 12, 29));
        Assert.Equal(7, periode.NombreJours);
        Assert.Equal(3, periode.NombreJoursOuvres);
        Assert.Equal(4, new Periode(new DateTime(2024, 12, 23), new DateTime(2024, 12, 29), TypeCalendrier.FranceHorsAlsaceMoselle, WorkingDays.LundiVendredi).NombreJoursOuvres);
        Assert.Equal(3, new Semaine(new DateTime(2024, 12, 25)).NombreJoursOuvres);

        // Saturday 1 June 2024 counts as ouvrable, but it is not ouvré when the working days are
        // LundiVendredi.
        Assert.True(Jour.EstJourOuvrable(new DateTime(2024, 6, 1), TypeCalendrier.FranceAlsaceMoselle));
        Assert.False(Jour.EstJourOuvre(new DateTime(2024, 6, 1), TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi));
    }

    [Fact]
    public void DurationsNormalizeTheirComponents()
    {
        // The components are days, hours, minutes and seconds: 25 hours 61 minutes carry into 1
        // day 2 hours 1 minute, and subtracting one hour leaves 1 day 1 hour 1 minute.
        var duree = new Duree(0, 25, 61, 0) - new Duree(new TimeSpan(1, 0, 0));
        Assert.Equal(1, duree.Jours);
        Assert.Equal(1, duree.Minutes);
        Assert.Equal(new TimeSpan(1, 1, 1, 0), duree.Value);
        // 30 seconds minus one minute is below zero, and EstDureeNegative reports it.
        Assert.True((new Duree(0, 0, 0, 30) - new Duree(0, 0, 1, 0)).EstDureeNegative);
    }

    [Fact]
    public void CalendarObjectsAreCopiedAndSerialized()
    {
        var semaine = new Semaine(2025, 1, TypeCalendrier.FranceHorsAlsaceMoselle);
        Semaine copie = semaine.Copy();
        Assert.Equal(semaine.NotationISO, copie.NotationISO);
        Assert.Equal(TypeCalendrier.FranceHorsAlsaceMoselle, copie.TypeCalendrier);

        // February of the leap year 2024 keeps its 29th as last day, and the same working-day
        // count, after serialization.
        var mois = (Mois)RoundTrip(new Mois(2024, 2));
        Assert.Equal(new DateTime(2024, 2, 29), mois.DernierJour);
        Assert.Equal(new Mois(2024, 2).NombreJoursOuvres, mois.NombreJoursOuvres);
        Assert.Equal(new Annee(2024).Paques, ((Annee)RoundTrip(new Annee(2024))).Paques);
        Assert.Equal(new DateTime(2024, 3, 4), new Jour(2024, 3, 4).Copy().Date);
        Assert.Equal(new Periode(new DateTime(2024, 1, 1), new DateTime(2024, 1, 31)), RoundTrip(new Periode(new DateTime(2024, 1, 1), new DateTime(2024, 1, 31))));
        // 1 hour, 2 minutes and 3 seconds give 3600 + 120 + 3 = 3723 seconds.
        Assert.Equal(3723, new Duree(0, 1, 2, 3).Copy().DureeTotaleSecondes);
    }

    /// <summary>
    /// Position is reset to 0 because Serialize leaves the stream at its end, and Deserialize would
    /// otherwise read nothing. Values passed in must be serializable by BinaryFormatter.
    /// </summary>
    internal static object RoundTrip(object value)
    {
        using var ms = new MemoryStream();
        new BinaryFormatter().Serialize(ms, value);
        ms.Position = 0;
        return new BinaryFormatter().Deserialize(ms);
    }
}
