using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using GallaTor.Extensions;

namespace GallaTor.TimeDateHelpers {
    /// <summary>
    ///     Représente un mois dans le calendrier.
    /// </summary>
    public sealed class Mois : IComparable<Mois> {
        /// <summary>
        ///     Classe de cache.
        /// </summary>
        sealed class CacheJour : ConcurrentDictionary<string, StatsJours> { }

        static CacheJour s_JoursCache;

        /// <summary>
        ///     Initialise une nouvelle instance de la classe <see cref="Mois"/>.
        /// </summary>
        /// <param name="dt">La date à partir de laquelle sera créé le mois.</param>
        public Mois(DateTime dt) : this(dt, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi) { }

        /// <summary>
        ///     Initialise une nouvelle instance de la classe <see cref="Mois"/>.
        /// </summary>
        /// <param name="dt">La date à partir de laquelle sera créé le mois.</param>
        /// <param name="cal">Le type de calendrier.</param>
        /// <param name="jourTravail">Le jour de travail.</param>
        public Mois(DateTime dt, TypeCalendrier cal, WorkingDays jourTravail) {
            InitializeVariables(dt.Year, dt.Month, cal, jourTravail);
        }

        /// <summary>
        ///     Initialise une nouvelle instance de la classe <see cref="Mois"/>.
        /// </summary>
        /// <param name="sAnnee">L'année au format chaîne de 2 ou 4 caractères.</param>
        /// <param name="sMois">Le mois au format chaîne de 1, 2 ou 4 caractères.</param>
        public Mois(string sAnnee, string sMois) : this(sAnnee, sMois, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi) { }

        /// <summary>
        ///     Initialise une nouvelle instance de la classe <see cref="Mois"/>.
        /// </summary>
        /// <param name="sAnnee">L'année au format chaîne de 2 ou 4 caractères.</param>
        /// <param name="sMois">Le mois au format chaîne de 1, 2 ou 4 caractères.</param>
        /// <param name="cal">Le type de calendrier.</param>
        /// <param name="jourTravail">Le jour de travail.</param>
        public Mois(string sAnnee, string sMois, TypeCalendrier cal, WorkingDays jourTravail) {
            if (string.IsNullOrWhiteSpace(sAnnee)) {
                throw new ArgumentNullException(nameof(sAnnee));
            }

            if (string.IsNullOrWhiteSpace(sMois)) {
                throw new ArgumentNullException(nameof(sMois));
            }

            sAnnee = sAnnee.Trim();
            sMois = sMois.Trim();

            if (sAnnee.Length != 2 && sAnnee.Length != 4) {
                throw new ArgumentException(CB_TimeDateHelpers.Mois_New_Year_ArgumentException);
            }

            if (sAnnee.Length == 2) {
                var sAnneeEnCours = DateTime.Now.Year.ToNumberFixedString(4);
                // A two-digit year takes its first two digits from the current four-digit year.
                // For example, "07" read during 2025 becomes "2007", never "1907".
                sAnnee = sAnneeEnCours[..^2] + sAnnee;
            }

            // Only one or two characters are accepted for the month. Any longer text is rejected
            // before parsing.
            if (sMois.Length > 2) {
                throw new ArgumentException(CB_TimeDateHelpers.Mois_New_Month_ArgumentException);
            }

            // A single digit is padded to two characters so that "3" and "03" parse the same way.
            if (sMois.Length == 1) {
                sMois = "0" + sMois;
            }

            // Parsing happens only after trimming and padding. Text that is not a number fails
            // here rather than in InitializeVariables, but the range of the value is checked
            // there.
            if (!int.TryParse(sAnnee, out var iAnnee)) {
                throw new ArgumentException(CB_TimeDateHelpers.Mois_New_Parse_ArgumentException);
            }

            if (!int.TryParse(sMois, out var iMois)) {
                throw new ArgumentException(CB_TimeDateHelpers.Mois_New_Parse_ArgumentException);
            }

            InitializeVariables(iAnnee, iMois, cal, jourTravail);
        }

        /// <summary>
        ///     Initialise une nouvelle instance de la classe <see cref="Mois"/>.
        /// </summary>
        /// <param name="iAnnee">L'année au format Int32.</param>
        /// <param name="iMois">Le mois au format Int32.</param>
        public Mois(int iAnnee, int iMois) : this(iAnnee, iMois, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi) { }

        /// <summary>
        ///     Initialise une nouvelle instance de la classe <see cref="Mois"/>.
        /// </summary>
        /// <param name="iAnnee">L'année au format Int32.</param>
        /// <param name="iMois">Le mois au format Int32.</param>
        /// <param name="cal">Le type de calendrier.</param>
        /// <param name="jourTravail">Le jour de travail.</param>
        public Mois(int iAnnee, int iMois, TypeCalendrier cal, WorkingDays jourTravail) {
            InitializeVariables(iAnnee, iMois, cal, jourTravail);
        }

        /// <summary>
        ///     Obtient le mois courant, en fonction de la date du jour.
        /// </summary>
        /// <value>Le mois courant.</value>
        public static Mois CurrentMois => new Mois(DateTime.Now);

        /// <summary>
        ///     Obtient l'année du mois.
        /// </summary>
        /// <value>L'année du mois.</value>
        public Annee Annee => new Annee(AnneeInt);

        /// <summary>
        ///     Obtient le numéro du mois au sein de l'année.
        /// </summary>
        /// <value>Le numéro du mois au sein de l'année.</value>
        public NomMois NumeroMois { get; private set; }

        /// <summary>
        ///     Obtient le premier jour du mois.
        /// </summary>
        /// <value>Le premier jour du mois.</value>
        public DateTime PremierJour { get; private set; }

        /// <summary>
        ///     Obtient le dernier jour du mois.
        /// </summary>
        /// <value>Le dernier jour du mois.</value>
        public DateTime DernierJour { get; private set; }

        /// <summary>
        ///     Obtient le jour de travail.
        /// </summary>
        /// <value>Le jour de travail.</value>
        public WorkingDays JoursTravail { get; private set; }

        /// <summary>
        ///     Obtient le nombre de jours au sein du mois.
        /// </summary>
        /// <value>Le nombre de jours au sein du mois.</value>
        public int NombreJours { get; private set; }

        /// <summary>
        ///     Obtient le nombre de jours ouvrables au sein du mois, en fonction du calendrier donné à la construction.
        /// </summary>
        /// <value>Le nombre de jours ouvrables au sein du mois.</value>
        public int NombreJoursOuvrables { get; private set; }

        /// <summary>
        ///     Obtient le nombre de jours ouvrés au sein du mois, en fonction du calendrier et du jour de travail donnés à la construction.
        /// </summary>
        /// <value>Le nombre de jours ouvrés au sein du mois.</value>
        public int NombreJoursOuvres { get; private set; }

        /// <summary>
        ///     Obtient la notation standard ISO 8601 du mois.
        /// </summary>
        /// <returns>La notation standard ISO 8601 du mois.</returns>
        public string NotationISO => "{0:D4}-{1:D2}".ToFormatInvariant(AnneeInt, (int) NumeroMois);

        /// <summary>
        ///     Obtient la situation temporelle du mois.
        /// </summary>
        /// <value>La situation temporelle du mois.</value>
        public SituationTemporelle Situation {
            get {
                var now = CurrentMois;
                // Compared against the current month built with the default calendar and
                // work-week. Both the ordering and the equality used here look only at year and
                // month, so the same month under another calendar still yields Present.
                return this < now ? SituationTemporelle.Passe : ToSortableNumber() == now.ToSortableNumber() ? SituationTemporelle.Present : SituationTemporelle.Futur;
            }
        }

        /// <summary>
        ///     Obtient le type de calendrier utilisé pour la création du mois.
        /// </summary>
        /// <value>Le type de calendrier utilisé pour la création du mois.</value>
        public TypeCalendrier TypeCalendrier { get; private set; }

        /// <summary>
        /// Created on first use and shared by every Mois. Entries are never removed.
        /// </summary>
        static CacheJour JourCache => s_JoursCache ??= new CacheJour();

        int AnneeInt { get; set; }

        /// <summary>
        ///     Obtient l'identifiant unique du mois (<see cref="TypeCalendrier"/> et <see cref="JoursTravail"/> compris).
        /// </summary>
        /// <value>L'identifiant unique du mois (<see cref="TypeCalendrier"/> et <see cref="JoursTravail"/> compris).</value>
        string MoisUniqueID => "{0}¤[{1}]¤[{2}]".ToFormatInvariant(NotationISO, TypeCalendrier, JoursTravail);

        /// <summary>
        ///     Indique si deux mois sont différents.
        /// </summary>
        /// <param name="mo1">Le premier mois.</param>
        /// <param name="mo2">Le second mois.</param>
        /// <returns>False si les mois sont égaux, True sinon.</returns>
        public static bool operator !=(Mois mo1, Mois mo2) {
            return !(mo1 == mo2);
        }

        /// <summary>
        ///     Indique si un premier mois est plus petit qu'un second.
        /// </summary>
        /// <param name="mo1">Le premier mois.</param>
        /// <param name="mo2">Le second mois.</param>
        /// <returns>True si le premier mois est plus petit que le second, False sinon.</returns>
        public static bool operator <(Mois mo1, Mois mo2) {
            // If either side is null, every ordering operator returns false, including <= and >=.
            if (mo1 is null || mo2 is null) {
                return false;
            }
            return mo1.ToSortableNumber() < mo2.ToSortableNumber();
        }

        /// <summary>
        ///     Indique si un premier mois est plus petit ou égal à un second.
        /// </summary>
        /// <param name="mo1">Le premier mois.</param>
        /// <param name="mo2">Le second mois.</param>
        /// <returns>True si le premier mois est plus petit ou égal au second, False sinon.</returns>
        public static bool operator <=(Mois mo1, Mois mo2) {
            if (mo1 is null || mo2 is null) {
                return false;
            }
            return mo1.ToSortableNumber() <= mo2.ToSortableNumber();
        }

        /// <summary>
        ///     Indique si deux mois sont identiques.
        /// </summary>
        /// <param name="mo1">Le premier mois.</param>
        /// <param name="mo2">Le second mois.</param>
        /// <returns>True si les mois sont égaux, False sinon.</returns>
        public static bool operator ==(Mois mo1, Mois mo2) {
            if (mo1 is null && mo2 is not null) {
                return false;
            }

            // Two nulls are equal. A null and a non-null are never equal.
            return mo1 is null && mo2 is null || (mo1 is not null && mo2 is not null && Equals(mo1, mo2));
        }

        /// <summary>
        ///     Indique si un premier mois est plus grand qu'un second.
        /// </summary>
        /// <param name="mo1">Le premier mois.</param>
        /// <param name="mo2">Le second mois.</param>
        /// <returns>True si le premier mois est plus grand que le second, False sinon.</returns>
        public static bool operator >(Mois mo1, Mois mo2) {
            if (mo1 is null || mo2 is null) {
                return false;
            }
            return mo1.ToSortableNumber() > mo2.ToSortableNumber();
        }

        /// <summary>
        ///     Indique si un premier mois est plus grand ou égal à un second.
        /// </summary>
        /// <param name="mo1">Le premier mois.</param>
        /// <param name="mo2">Le second mois.</param>
        /// <returns>True si le premier mois est plus grand ou égal au second, False sinon.</returns>
        public static bool operator >=(Mois mo1, Mois mo2) {
            if (mo1 is null || mo2 is null) {
                return false;
            }
            return mo1.ToSortableNumber() >= mo2.ToSortableNumber();
        }

        /// <summary>
        ///     Obtient tous les mois de l'année donnée.
        /// </summary>
        /// <param name="an">L'année donnée.</param>
        /// <returns>Tous les mois de l'année donnée.</returns>
        public static ReadOnlyMoisCollection GetAllMonthOfYear(Annee an) {
            if (an is not null) {
                return GetMonth(an.PremierJour, an.DernierJour);
            }
            throw new ArgumentNullException(nameof(an));
        }

        /// <summary>
        ///     Obtient les mois depuis l'année donnée.
        /// </summary>
        /// <param name="fromAnnee">L'année donnée.</param>
        /// <returns>Les mois depuis l'année donnée.</returns>
        public static ReadOnlyMoisCollection GetMonth(Annee fromAnnee) {
            if (fromAnnee is not null) {
                return GetMonth(fromAnnee.PremierJour, DateTime.Now);
            }
            throw new ArgumentNullException(nameof(fromAnnee));
        }

        /// <summary>
        ///     Obtient les mois depuis l'année et jusqu'à l'année donnée.
        /// </summary>
        /// <param name="fromAnnee">L'année de départ.</param>
        /// <param name="toAnnee">L'année d'arrivée.</param>
        /// <returns>Les mois depuis l'année et jusqu'à l'année donnée.</returns>
        public static ReadOnlyMoisCollection GetMonth(Annee fromAnnee, Annee toAnnee) {
            if (fromAnnee is null) {
                throw new ArgumentNullException(nameof(fromAnnee));
            }

            if (toAnnee is null) {
                throw new ArgumentNullException(nameof(toAnnee));
            }

            return GetMonth(fromAnnee.PremierJour, toAnnee.DernierJour);
        }

        /// <summary>
        ///     Obtient les mois depuis ce mois.
        /// </summary>
        /// <param name="fromMois">Le mois de départ.</param>
        /// <returns>Les mois depuis le mois donné.</returns>
        public static ReadOnlyMoisCollection GetMonth(Mois fromMois) {
            return fromMois is not null ? GetMonth(fromMois.PremierJour, DateTime.Now) : throw new ArgumentNullException(nameof(fromMois));
        }

        /// <summary>
        ///     Obtient les mois depuis le premier mois et jusqu'au second mois.
        /// </summary>
        /// <param name="fromMois">Le premier mois.</param>
        /// <param name="toMois">Le second mois.</param>
        /// <returns>Les mois depuis le premier mois et jusqu'au second mois.</returns>
        public static ReadOnlyMoisCollection GetMonth(Mois fromMois, Mois toMois) {
            if (fromMois is null) {
                throw new ArgumentNullException(nameof(fromMois));
            }

            if (toMois is null) {
                throw new ArgumentNullException(nameof(toMois));
            }

            return GetMonth(fromMois.PremierJour, toMois.DernierJour);
        }

        /// <summary>
        ///     Obtient les mois à partir de la date donnée.
        /// </summary>
        /// <param name="fromDate">La date de départ.</param>
        public static ReadOnlyMoisCollection GetMonth(DateTime fromDate) {
            // The default DateTime stands for a missing argument and is reported as a null
            // argument.
            if (fromDate != default(DateTime)) {
                return GetMonth(fromDate, DateTime.Now);
            }
            throw new ArgumentNullException(nameof(fromDate));
        }

        /// <summary>
        ///     Obtient les mois depuis la première date donnée et jusqu'à la seconde date donnée.
        /// </summary>
        /// <param name="fromDate">La première date.</param>
        /// <param name="toDate">La seconde date.</param>
        public static ReadOnlyMoisCollection GetMonth(DateTime fromDate, DateTime toDate) {
            if (fromDate == default(DateTime)) {
                throw new ArgumentNullException(nameof(fromDate));
            }

            if (toDate == default(DateTime)) {
                throw new ArgumentNullException(nameof(toDate));
            }

            // Years below 100 are refused here because each Mois built in the loop would reject
            // them anyway.
            if (fromDate.Year < 100) {
                throw new ArgumentException(CB_TimeDateHelpers.Mois_GetMonth_YearBegin_ArgumentException);
            }

            if (toDate.Year < 100) {
                throw new ArgumentException(CB_TimeDateHelpers.Mois_GetMonth_YearEnd_ArgumentException);
            }

            if (fromDate > toDate) {
                throw new ArgumentException(CB_TimeDateHelpers.Mois_GetMonth_ArgumentException.ToFormatInvariant(fromDate.ToShortDateString(), toDate.ToShortDateString()));
            }

            var mois = new Mois(fromDate);
            // The loop starts from the month of fromDate. The day and the time of fromDate play no
            // part.
            var moisCourant = Convert.ToInt32(mois.NumeroMois);

            var moisTotal = new List<Mois>();

            var anneeCourante = mois.Annee.AnneeNumber;
            var annee = toDate.Year;

            // Walks from the month of fromDate to the month of toDate, both included. For example,
            // 15 Nov 2023 to 2 Feb 2024 gives Nov, Dec, Jan and Feb. The break only leaves the
            // inner loop; the outer loop then steps past toDate.Year and ends. Every month in the
            // result uses the default calendar and work-week, whatever the arguments were built
            // with.
            for (; anneeCourante <= annee; anneeCourante++) {
                for (; moisCourant <= 12; moisCourant++) {
                    moisTotal.Add(new Mois(anneeCourante, moisCourant));
                    if (anneeCourante == toDate.Year && moisCourant == Convert.ToInt32(toDate.Month)) {
                        break;
                    }
                }
                // Every year after the first starts again at January.
                moisCourant = 1;
            }

            return new ReadOnlyMoisCollection(moisTotal);
        }

        /// <summary>
        ///     Obtient les mois depuis la date donnée.
        /// </summary>
        /// <param name="fromDate">La date de départ.</param>
        public static ReadOnlyMoisCollection GetMonth(DateOnly fromDate) {
            if (fromDate != default(DateOnly)) {
                return GetMonth(fromDate.ToDateTime());
            }
            throw new ArgumentNullException(nameof(fromDate));
        }

        /// <summary>
        ///     Obtient les mois depuis la première date donnée et jusqu'à la seconde date donnée.
        /// </summary>
        /// <param name="fromDate">La première date.</param>
        /// <param name="toDate">La seconde date.</param>
        public static ReadOnlyMoisCollection GetMonth(DateOnly fromDate, DateOnly toDate) {
            if (fromDate == default(DateOnly)) {
                throw new ArgumentNullException(nameof(fromDate));
            }

            if (toDate == default(DateOnly)) {
                throw new ArgumentNullException(nameof(toDate));
            }

            return GetMonth(fromDate.ToDateTime(), toDate.ToDateTime());
        }

        /// <summary>
        ///     Indique l'emplacement d'un mois dans l'ordre de tri, par rapport à un autre mois.
        /// </summary>
        /// <param name="other">Le second mois.</param>
        /// <returns>L'entier signé indiquant l'emplacement du mois dans l'ordre de tri.</returns>
        public int CompareTo(Mois other) {
            if (other is null) {
                throw new ArgumentNullException(nameof(other));
            }

            // Four-digit year and two-digit month padding make ordinal text order match
            // chronological order. For example, "0999-12" sorts before "2024-01". Calendar and
            // work-week do not take part, so CompareTo can return 0 for months that Equals treats
            // as different.
            return string.Compare(NotationISO, other.NotationISO, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        ///     Indique si la date donnée est comprise au sein du mois.
        /// </summary>
        /// <param name="dt">La date à tester.</param>
        /// <returns>True si la date donnée est comprise au sein du mois, False sinon.</returns>
        public bool Contains(DateTime dt) {
            if (dt != default(DateTime)) {
                return PremierJour <= dt && dt.Date <= DernierJour;
            }

            throw new ArgumentNullException(nameof(dt));
        }

        /// <summary>
        ///     Indique si la date donnée est comprise au sein du mois.
        /// </summary>
        /// <param name="dt">La date à tester.</param>
        /// <returns>True si la date donnée est comprise au sein du mois, False sinon.</returns>
        public bool Contains(DateOnly dt) {
            if (dt != default(DateOnly)) {
                return Contains(dt.ToDateTime());
            }

            throw new ArgumentNullException(nameof(dt));
        }

        /// <summary>
        ///     Retourne la date de <paramref name="jour"/> du mois.
        /// </summary>
        /// <param name="jour">Le numéro du jour.</param>
        /// <returns>La date de <paramref name="jour"/> du mois.</returns>
        public DateTime DonneJour(int jour) {
            // Accepts only 1 through NombreJours. For example, 30 is refused for February.
            if (!(jour < 1 || jour > NombreJours)) {
                return new DateTime(AnneeInt, (int) NumeroMois, jour);
            }

            throw new ArgumentException(CB_TimeDateHelpers.Mois_DonneJour_ArgumentException.ToFormatInvariant(NombreJours));
        }

        /// <summary>
        ///     Returns a value indicating whether this instance is equal to a specified object.
        /// </summary>
        /// <param name="obj">An object to compare with this instance.</param>
        /// <returns>true if <paramref name="obj"/> is an instance of <see cref="Mois"/> and equals the value of this instance; otherwise, false.</returns>
        public override bool Equals(object obj) {
            return obj is Mois mois && MoisUniqueID == mois.MoisUniqueID;
        }

        /// <summary>
        ///     Returns the hash code for this instance.
        /// </summary>
        /// <returns>A 32-bit signed integer that is the hash code for this instance.</returns>
        public override int GetHashCode() {
            // Built from the same fields as MoisUniqueID, so equal months give equal hashes.
            return HashCode.Combine(TypeCalendrier, JoursTravail, AnneeInt, NumeroMois);
        }

        /// <summary>
        ///     Obtient le libellé du mois enfonction du format donné.
        /// </summary>
        /// <param name="format">Le format du mois.</param>
        /// <returns>Le libellé du mois enfonction du format donné.</returns>
        public string GetLibelle(FormatMois format) {
            // The fr-FR culture fixes month names, for example "mars 2024" for the long form,
            // regardless of the thread culture.
            var frc = CultureInfo.GetCultureInfo("fr-FR");
            string libelle;
            switch (format) {
                case FormatMois.ParDefaut:
                    libelle = PremierJour.ToString("yyyy-MM", frc);
                    break;
                case FormatMois.MoisAbregeAnneeCourt:
                    libelle = PremierJour.ToString("MMM yy", frc);
                    break;
                case FormatMois.MoisAbregeAnneeLong:
                    libelle = PremierJour.ToString("MMM yyyy", frc);
                    break;
                case FormatMois.MoisLongAnneeCourt:
                    libelle = PremierJour.ToString("MMMM yy", frc);
                    break;
                case FormatMois.MoisLongAnneeLong:
                    libelle = PremierJour.ToString("MMMM yyyy", frc);
                    break;
                default:
                    throw new ArgumentOutOfRangeException(nameof(format));
            }

            return libelle;
        }

        /// <summary>
        ///     Converts the value of the current <see cref="Mois"/> object to its equivalent string representation.
        /// </summary>
        /// <returns>A string representation of value of the current <see cref="Mois"/> object.</returns>
        public override string ToString() {
            return GetLibelle(FormatMois.ParDefaut);
        }

        /// <summary>
        ///     Compte le nombre de jours ouvrables et ouvrés en fonction du type de calendrier.
        /// </summary>
        /// <param name="m">The instance of <see cref="Mois"/>.</param>
        /// <returns>Le nombre de jours ouvrables et ouvrés en fonction du type de calendrier.</returns>
        static StatsJours CompteJoursOuvr(Mois m) {
            var result = new StatsJours {
                NbJoursOuvrables = 0,
                NbJoursOuvres = 0
            };

            // Counts every day of the month once. A day can add to both totals, one total, or
            // neither.
            for (int i = 1, j = m.NombreJours; i <= j; i++) {
                var jour = new DateTime(m.Annee.AnneeNumber, (int) m.NumeroMois, i);
                if (Jour.EstJourOuvrable(jour, m.TypeCalendrier)) {
                    result.NbJoursOuvrables++;
                }

                if (Jour.EstJourOuvre(jour, m.TypeCalendrier, m.JoursTravail)) {
                    result.NbJoursOuvres++;
                }
            }

            return result;
        }

        static StatsJours GetStatsJour(Mois m) {
            // The check and AddOrUpdate are not one atomic step, so two threads may count the same
            // key. The update delegate keeps the value already stored, so the first stored result
            // wins and both callers read the same entry.
            if (!JourCache.ContainsKey(m.MoisUniqueID)) {
                var newcompte = CompteJoursOuvr(m);
                // The entry is keyed by MoisUniqueID, so months that differ only by calendar or
                // work-week are counted separately.
                _ = JourCache.AddOrUpdate(m.MoisUniqueID, newcompte, (key, oldValue) => oldValue);
            }
            return JourCache[m.MoisUniqueID];
        }

        [MemberNotNull(nameof(JoursTravail))]
        void InitializeVariables(int iAnnee, int iMois, TypeCalendrier cal, WorkingDays jourTravail) {
            // Years are limited to 100 through 9999. This keeps the four-digit ISO form and
            // year*100+month well defined, and DateTime cannot go past 9999.
            if (iAnnee < 100 || iAnnee > 9999) {
                throw new ArgumentException(CB_TimeDateHelpers.Mois_InitializeVariables_Year_ArgumentException);
            }

            if (iMois < 1 || iMois > 12) {
                throw new ArgumentException(CB_TimeDateHelpers.Mois_InitializeVariables_Month_ArgumentException);
            }

            if (jourTravail is null) {
                throw new ArgumentNullException(nameof(jourTravail));
            }

            // A calendar whose numeric value is zero is rejected, so every cache key names a real
            // calendar.
            if ((int) cal == 0) {
                throw new ArgumentException(CB_TimeDateHelpers.Mois_InitializeVariables_Calendrier_ArgumentException.ToFormatInvariant(cal));
            }

            // Every field must be set before GetStatsJour runs, because both the cache key and the
            // day count read TypeCalendrier, JoursTravail, AnneeInt, NumeroMois and NombreJours
            // from this instance.
            TypeCalendrier = cal;
            JoursTravail = jourTravail;
            AnneeInt = iAnnee;
            NumeroMois = (NomMois) iMois;
            // Feeds the day loop in CompteJoursOuvr. For example, February 2024 gives 29 and
            // February 2023 gives 28.
            NombreJours = DateTime.DaysInMonth(iAnnee, iMois);
            PremierJour = new DateTime(iAnnee, iMois, 1);
            // DernierJour is midnight of the last day; Contains compares only the date part, so any
            // later time on that same day still counts.
            DernierJour = new DateTime(iAnnee, iMois, NombreJours);

            #pragma warning disable S3358
            var jourStats = GetStatsJour(this);
            #pragma warning restore S3358
            // The indexer either returns a stored entry or throws, so this branch always runs when
            // GetStatsJour returns.
            if (jourStats is not null) {
                NombreJoursOuvrables = jourStats.NbJoursOuvrables;
                NombreJoursOuvres = jourStats.NbJoursOuvres;
            }
        }

        int ToSortableNumber() {
            // Orders by year and then month, for example March 2024 gives 202403. Calendar and
            // work-week are ignored, so two months that are unequal under == can still compare as
            // neither smaller nor larger.
            return Annee.AnneeNumber * 100 + (int) NumeroMois;
        }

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
