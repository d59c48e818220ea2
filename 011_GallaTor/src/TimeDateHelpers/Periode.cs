using System;
using System.Collections.Concurrent;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using GallaTor.Extensions;

namespace GallaTor.TimeDateHelpers {
    /// <summary>
    ///     Représente une période de temps entre deux dates.
    /// </summary>
    public sealed class Periode : IComparable<Periode> {
        /// <summary>
        ///     Classe de cache.
        /// </summary>
        sealed class CacheJour : ConcurrentDictionary<string, StatsJours> { }

        static CacheJour s_JoursCache;

        /// <summary>
        ///     Initialise une nouvelle instance de la classe <see cref="Periode"/>.
        /// </summary>
        /// <param name="dtDebut">La date de début de la période.</param>
        /// <param name="dtFin">La date de fin de la période.</param>
        public Periode(DateTime dtDebut, DateTime dtFin) : this(dtDebut, dtFin, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi) { }

        /// <summary>
        ///     Initialise une nouvelle instance de la classe <see cref="Periode"/>.
        /// </summary>
        /// <param name="dtDebut">La date de début de la période.</param>
        /// <param name="dtFin">La date de fin de la période.</param>
        /// <param name="cal">Le type de calendrier.</param>
        /// <param name="jourTravail">Le jour de travail.</param>
        public Periode(DateTime dtDebut, DateTime dtFin, TypeCalendrier cal, WorkingDays jourTravail) {
            InitializeVariables(dtDebut, dtFin, cal, jourTravail);
        }

        /// <summary>
        ///     Obtient le premier jour de la période.
        /// </summary>
        /// <value>Le premier jour de la période.</value>
        public DateTime PremierJour { get; private set; }

        /// <summary>
        ///     Obtient le dernier jour de la période.
        /// </summary>
        /// <value>Le dernier jour de la période.</value>
        public DateTime DernierJour { get; private set; }

        /// <summary>
        ///     Obtient le jour de travail.
        /// </summary>
        /// <value>Le jour de travail.</value>
        public WorkingDays JoursTravail { get; private set; }

        /// <summary>
        ///     Obtient le nombre de jours au sein de la période.
        /// </summary>
        /// <value>Le nombre de jours au sein de la période.</value>
        public int NombreJours { get; private set; }

        /// <summary>
        ///     Obtient le nombre de jours ouvrables au sein de la période.
        /// </summary>
        /// <value>Le nombre de jours ouvrables au sein de la période.</value>
        public int NombreJoursOuvrables { get; private set; }

        /// <summary>
        ///     Obtient le nombre de jours ouvrés au sein de la période.
        /// </summary>
        /// <value>Le nombre de jours ouvrés au sein de la période.</value>
        public int NombreJoursOuvres { get; private set; }

        /// <summary>
        ///     Obtient le type de calendrier utilisé pour la création de la période.
        /// </summary>
        /// <value>Le type de calendrier utilisé pour la création de la période.</value>
        public TypeCalendrier TypeCalendrier { get; private set; }

        /// <summary>
        /// Created on first use and shared by every Periode. Entries are never removed, so each
        /// distinct range, calendar and work-week adds one entry.
        /// </summary>
        static CacheJour JourCache => s_JoursCache ??= new CacheJour();

        /// <summary>
        ///     Obtient l'identifiant unique de la période (<see cref="TypeCalendrier"/> et <see cref="JoursTravail"/> compris).
        /// </summary>
        /// <value>L'identifiant unique de la période (<see cref="TypeCalendrier"/> et <see cref="JoursTravail"/> compris).</value>
        string PeriodeUniqueID => "{0}-{1}¤[{2}]¤[{3}]".ToFormatInvariant(PremierJour.ToString("yyyyMMdd", CultureInfo.InvariantCulture), DernierJour.ToString("yyyyMMdd", CultureInfo.InvariantCulture), TypeCalendrier, JoursTravail);

        /// <summary>
        ///     Indique si deux périodes sont différentes.
        /// </summary>
        /// <param name="pe1">La première période.</param>
        /// <param name="pe2">La seconde période.</param>
        /// <returns>True si les périodes sont différentes, False dans le cas contraire.</returns>
        public static bool operator !=(Periode pe1, Periode pe2) {
            return !(pe1 == pe2);
        }

        /// <summary>
        ///     Indique si la première période est antérieure à la seconde.
        /// </summary>
        /// <param name="pe1">La première période.</param>
        /// <param name="pe2">La seconde période.</param>
        /// <returns>True si la première période est antérieure à la seconde, False dans le cas contraire.</returns>
        public static bool operator <(Periode pe1, Periode pe2) {
            // If either side is null, every ordering operator returns false.
            if (pe1 is null || pe2 is null) {
                return false;
            }

            return pe1.ToSortableNumber() < pe2.ToSortableNumber();
        }

        /// <summary>
        ///     Indique si la première période est antérieure ou égale à la seconde.
        /// </summary>
        /// <param name="pe1">La première période.</param>
        /// <param name="pe2">La seconde période.</param>
        /// <returns>True si la première période est antérieure ou égale à la seconde, False dans le cas contraire.</returns>
        public static bool operator <=(Periode pe1, Periode pe2) {
            if (pe1 is null || pe2 is null) {
                return false;
            }

            return pe1.ToSortableNumber() <= pe2.ToSortableNumber();
        }

        /// <summary>
        ///     Indique si deux périodes sont identiques.
        /// </summary>
        /// <param name="pe1">La première période.</param>
        /// <param name="pe2">La seconde période.</param>
        /// <returns>True si les périodes sont identiques, False dans le cas contraire.</returns>
        public static bool operator ==(Periode pe1, Periode pe2) {
            if (pe1 is null && pe2 is not null) {
                return false;
            }

            // Two nulls are equal. A null and a non-null are never equal.
            return pe1 is null && pe2 is null || (pe1 is not null && pe2 is not null && Equals(pe1, pe2));
        }

        /// <summary>
        ///     Indique si la première période est postérieure à la seconde.
        /// </summary>
        /// <param name="pe1">La première période.</param>
        /// <param name="pe2">La seconde période.</param>
        /// <returns>True si la première période est postérieure à la seconde, False dans le cas contraire.</returns>
        public static bool operator >(Periode pe1, Periode pe2) {
            if (pe1 is null || pe2 is null) {
                return false;
            }

            return pe1.ToSortableNumber() > pe2.ToSortableNumber();
        }

        /// <summary>
        ///     Indique si la première période est postérieure ou égale à la seconde.
        /// </summary>
        /// <param name="pe1">La première période.</param>
        /// <param name="pe2">La seconde période.</param>
        /// <returns>True si la première période est postérieure ou égale à la seconde, False dans le cas contraire.</returns>
        public static bool operator >=(Periode pe1, Periode pe2) {
            if (pe1 is null || pe2 is null) {
                return false;
            }

            return pe1.ToSortableNumber() >= pe2.ToSortableNumber();
        }

        /// <summary>
        ///     Indique l'emplacement d'une période dans l'ordre de tri, par rapport à une autre période.
        /// </summary>
        /// <param name="other">La seconde période.</param>
        /// <returns>L'entier signé indiquant l'emplacement de la période dans l'ordre de tri.</returns>
        public int CompareTo(Periode other) {
            // The key begins with the two yyyyMMdd dates, so ordinal text order follows the start
            // date and then the end date. Calendar and work-week text only break ties.
            return other is null ? throw new ArgumentNullException(nameof(other)) : string.Compare(PeriodeUniqueID, other.PeriodeUniqueID, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        ///     Indique si la date donnée est comprise au sein de la période.
        /// </summary>
        /// <param name="dt">La date à vérifier.</param>
        /// <returns>True si la date donnée est comprise au sein de la période, False dans le cas contraire.</returns>
        public bool Contains(DateTime dt) {
            // The default DateTime counts as a missing argument. The bounds keep their full time
            // of day, so a moment later on the end date falls outside the period.
            return dt != default(DateTime) ? PremierJour <= dt && dt <= DernierJour : throw new ArgumentNullException(nameof(dt));
        }

        /// <summary>
        ///     Returns a value indicating whether this instance is equal to a specified object.
        /// </summary>
        /// <param name="obj">An object to compare with this instance.</param>
        /// <returns>true if <paramref name="obj"/> is an instance of <see cref="Periode"/> and equals the value of this instance; otherwise, false.</returns>
        public override bool Equals(object obj) {
            return obj is Periode periode && PeriodeUniqueID == periode.PeriodeUniqueID;
        }

        /// <summary>
        ///     Returns the hash code for this instance.
        /// </summary>
        /// <returns>A 32-bit signed integer that is the hash code for this instance.</returns>
        public override int GetHashCode() {
            return PeriodeUniqueID.GetHashCode(StringComparison.Ordinal);
        }

        /// <summary>
        ///     Converts the value of the current <see cref="Periode"/> object to its equivalent string representation.
        /// </summary>
        /// <returns>A string representation of value of the current <see cref="Periode"/> object.</returns>
        public override string ToString() {
            var frc = CultureInfo.GetCultureInfo("fr-FR");
            return PremierJour.ToString("d", frc) + " au " + DernierJour.ToString("d", frc);
        }

        /// <summary>
        ///     Compte le nombre de jours ouvrables et ouvrés en fonction du type de calendrier.
        /// </summary>
        /// <param name="p">The instance of <see cref="Periode"/>.</param>
        /// <returns>Le nombre de jours ouvrables et ouvrés en fonction du type de calendrier.</returns>
        static StatsJours CompteJoursOuvres(Periode p) {
            var result = new StatsJours {
                NbJoursOuvrables = 0,
                NbJoursOuvres = 0
            };

            for (int i = 1, j = p.NombreJours; i <= j; i++) {
                // Each day keeps the time of day of PremierJour. Only the date part matters to the
                // day checks.
                var jour = p.PremierJour.AddDays(i - 1);
                if (Jour.EstJourOuvrable(jour, p.TypeCalendrier)) {
                    result.NbJoursOuvrables++;
                }

                if (Jour.EstJourOuvre(jour, p.TypeCalendrier, p.JoursTravail)) {
                    result.NbJoursOuvres++;
                }
            }

            return result;
        }

        static StatsJours GetStatsJour(Periode p) {
            // As in Mois, two threads may both count the same key. The first stored value is kept
            // and returned to both.
            var cacheKey = p.PeriodeUniqueID + "¤" + p.NombreJours.ToString(CultureInfo.InvariantCulture);
            if (!JourCache.ContainsKey(cacheKey)) {
                var newcompte = CompteJoursOuvres(p);
                _ = JourCache.AddOrUpdate(cacheKey, newcompte, (key, oldValue) => oldValue);
            }
            return JourCache[cacheKey];
        }

        [MemberNotNull(nameof(JoursTravail))]
        void InitializeVariables(DateTime dtDebut, DateTime dtFin, TypeCalendrier cal, WorkingDays jourTravail) {
            // DateTime.MinValue is treated as a missing date.
            if (dtDebut == DateTime.MinValue) {
                throw new ArgumentNullException(nameof(dtDebut));
            }

            if (dtFin == DateTime.MinValue) {
                throw new ArgumentNullException(nameof(dtFin));
            }

            // The end must be strictly after the start, so a period whose start and end are the
            // same instant is rejected.
            if (dtFin <= dtDebut) {
                throw new ArgumentException(CB_TimeDateHelpers.Periode_InitializeVariables_ArgumentException.ToFormatInvariant(dtDebut.ToShortDateString(), dtFin.ToShortDateString()));
            }

            if (jourTravail is null) {
                throw new ArgumentNullException(nameof(jourTravail));
            }

            // A calendar with numeric value zero is refused with the same message as in Mois.
            if ((int) cal == 0) {
                throw new ArgumentException(CB_TimeDateHelpers.Mois_InitializeVariables_Calendrier_ArgumentException.ToFormatInvariant(cal));
            }

            // All fields must be set before GetStatsJour, because the key and the day count read
            // them from this instance.
            TypeCalendrier = cal;
            JoursTravail = jourTravail;
            PremierJour = dtDebut;
            DernierJour = dtFin;
            // Days counts whole elapsed days and drops the rest, then the start day is added. For
            // example, 1 Mar 10:00 to 3 Mar 09:00 gives 1 + 1 = 2 days. Times of day can therefore
            // shorten the count by one compared with the calendar dates.
            NombreJours = (dtFin - dtDebut).Days + 1;
            var jourStats = GetStatsJour(this);
            if (jourStats is not null) {
                NombreJoursOuvrables = jourStats.NbJoursOuvrables;
                NombreJoursOuvres = jourStats.NbJoursOuvres;
            }
        }

        #pragma warning disable S6781
        /// <summary>
        /// The two eight-digit dates are joined into one sixteen-digit number, which fits in a
        /// long. For example, 5 Jan 2024 to 10 Feb 2024 gives 2024010520240210. This orders by
        /// start date and then by end date, with the time of day ignored.
        /// </summary>
        long ToSortableNumber() => long.Parse($"{PremierJour:yyyyMMdd}{DernierJour:yyyyMMdd}", CultureInfo.InvariantCulture);
        #pragma warning restore S6781

        /// <summary>
        ///     Classe utilisé pour le cache des jours.
        /// </summary>
        sealed class StatsJours {
            public int NbJoursOuvrables { get; set; }

            public int NbJoursOuvres { get; set; }

            /// <summary>
            ///     Initializes a new instance of the <see cref="StatsJours"/> class.
            /// </summary>
            public StatsJours() { }
        }
    }
}
