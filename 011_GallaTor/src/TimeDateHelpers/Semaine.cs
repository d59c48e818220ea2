using GallaTor.Extensions;
using System.Collections.ObjectModel;
using System.Data;
using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

namespace GallaTor.TimeDateHelpers
{
    /// <summary>
    /// Classe pour gérer les semaines.
    /// </summary>
    public sealed class Semaine : IComparable<Semaine>
    {
        /// <summary>
        /// Premier jour de la semaine - Norme ISO 8601 - DIN 1355-1
        /// </summary>
        private const DayOfWeek FIRST_DAY_OF_WEEK = DayOfWeek.Monday;
        /// <summary>
        /// Permet de définir le type de calcul pour la semaine - Norme ISO 8601 - DIN 1355-1
        /// </summary>
        private const CalendarWeekRule WEEK_RULE = CalendarWeekRule.FirstFourDayWeek;

        /// <summary>
        /// Verrou protégeant les accès au cache des jours.
        /// </summary>
        static private readonly object s_CacheLock = new();
        /// <summary>
        /// Filled lazily by GetStatsJour, keyed by SemaineUniqueID, and shared by every instance
        /// for the life of the process.
        /// </summary>
        static private CacheJour? s_JoursCache;

        /// <summary>
        /// Constructeur par défaut.
        /// </summary>
        /// <param name="jour">Jour de la semaine à initialiser.</param>
        /// <exception cref="ArgumentNullException"></exception>
        public Semaine(Jour jour) : this(jour, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi) { }

        public Semaine(Jour jour, TypeCalendrier cal) : this(jour, cal, WorkingDays.LundiVendredi) { }

        public Semaine(Jour jour, TypeCalendrier cal, WorkingDays jourTravail)
        {
            if (jour == null)
            {
                throw new ArgumentNullException(nameof(jour));
            }
            // The null check comes first because reading jour.Date on a null reference would throw
            // before the argument could be named.
            InitializeVariables(jour.Date, cal, jourTravail);
        }

        /// <summary>
        /// Constructeur par défaut.
        /// </summary>
        /// <param name="dt">Date de la semaine à initialiser.</param>
        /// <exception cref="ArgumentNullException"></exception>
        public Semaine(DateTime dt) : this(dt, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi) { }

        public Semaine(DateTime dt, TypeCalendrier cal) : this(dt, cal, WorkingDays.LundiVendredi) { }

        public Semaine(DateTime dt, TypeCalendrier cal, WorkingDays jourTravail)
        {
            InitializeVariables(dt, cal, jourTravail);
        }

        /// <summary>
        /// Constructeur à partir d'une string ISO : {YYYY}-W{ww}
        /// </summary>
        /// <param name="sSemaine">Chaine à analyser au format ISO.</param>
        /// <exception cref="ArgumentException"></exception>
        public Semaine(string sSemaine) : this(sSemaine, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi) { }

        public Semaine(string sSemaine, TypeCalendrier cal) : this(sSemaine, cal, WorkingDays.LundiVendredi) { }

        public Semaine(string sSemaine, TypeCalendrier cal, WorkingDays jourTravail)
        {
            // Vérifie que la string fournie n'est pas vide
            if (string.IsNullOrWhiteSpace(sSemaine))
            {
                // Blank or whitespace text is reported as a null argument, while text in the wrong
                // shape falls through to the format check below.
                throw new ArgumentNullException(nameof(sSemaine));
            }
            // Vérifie le format de la date
            if (!Regex.IsMatch(sSemaine, @"^\d{4}-W\d{2}$"))
            {
                // The pattern only fixes the shape, so "2024-W99" passes here and is rejected by
                // the week range check in InitializeVariables.
                throw new ArgumentException(CB_TimeDateHelpers.Semaine_New_WeekString_ArgumentException.ToFormatInvariant(sSemaine));
            }
            // Extrait l'année et la semaine
            int iAnnee = int.Parse(sSemaine.Substring(0, 4), CultureInfo.InvariantCulture);
            // Index 6 skips the four year digits, the dash and the 'W'. For example, "2024-W07"
            // gives year 2024 and week 7.
            int iSemaine = int.Parse(sSemaine.Substring(6, 2), CultureInfo.InvariantCulture);
            InitializeVariables(iAnnee, iSemaine, cal, jourTravail);
        }

        /// <summary>
        /// Constructeur avec année et semaine int.
        /// </summary>
        /// <param name="iAnnee">Année au format yyyy</param>
        /// <param name="iSemaine">Numéro de semaine</param>
        /// <exception cref="ArgumentException"></exception>
        public Semaine(int iAnnee, int iSemaine) : this(iAnnee, iSemaine, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi) { }

        public Semaine(int iAnnee, int iSemaine, TypeCalendrier cal) : this(iAnnee, iSemaine, cal, WorkingDays.LundiVendredi) { }

        public Semaine(int iAnnee, int iSemaine, TypeCalendrier cal, WorkingDays jourTravail)
        {
            InitializeVariables(iAnnee, iSemaine, cal, jourTravail);
        }

        /// <summary>
        /// Retourne la semaine actuelle.
        /// </summary>
        public static Semaine CurrentWeek => new(DateTime.Now);

        /// <summary>
        /// Retourne le dernier jour de la semaine (Dimanche)
        /// </summary>
        public DateTime DernierJour => PremierJour.AddDays(6);
        /// <summary>
        /// Retourne les jours travaillés de la semaine.
        /// </summary>
        public WorkingDays JoursTravail { get; private set; }
        /// <summary>
        /// Retourne le nombre de jours ouvrables de la semaine.
        /// </summary>
        public int NombreJoursOuvrables => GetStatsJour(this).NbJoursOuvrables;
        /// <summary>
        /// Retourne le nombre de jours ouvrés de la semaine.
        /// </summary>
        public int NombreJoursOuvres => GetStatsJour(this).NbJoursOuvres;
        /// <summary>
        /// Retourne la semaine au format ISO 8601 - DIN 1355-1 : {YYYY}-W{ww}
        /// </summary>
        public string NotationISO => "{0:D4}-W{1:D2}".ToFormatInvariant(NumeroAnnee, NumeroSemaine);
        /// <summary>
        /// Retourne le numéro de l'année pour cette semaine.
        /// </summary>
        public int NumeroAnnee { get; private set; }
        /// <summary>
        /// Retourne le numéro de semaine dans l'anné - Norme ISO 8601 - DIN 1355-1
        /// </summary>
        public int NumeroSemaine { get; private set; }
        /// <summary>
        /// Retourne le premier jour de la semaine (Lundi)
        /// </summary>
        public DateTime PremierJour { get; private set; }
        /// <summary>
        /// Retourne la situation temporelle de la semaine.
        /// </summary>
        public SituationTemporelle Situation
        {
            get
            {
                // Compared against the week of DateTime.Now, so the result changes over time for
                // the same instance.
                Semaine current = CurrentWeek;

                if (this < current)
                    return SituationTemporelle.Passe;
                // The ordering operators compare only year and week, so a week with the same number
                // but a different calendar or working days reports Present.
                if (this > current)
                    return SituationTemporelle.Futur;
                return SituationTemporelle.Present;
            }
        }
        /// <summary>
        /// Type de calendrier à utiliser pour cette semaine.
        /// </summary>
        public TypeCalendrier TypeCalendrier { get; private set; }

        /// <summary>
        /// Accesseur du cache des jours
        /// </summary>
        private static CacheJour JourCache
        {
            get
            {
                s_JoursCache ??= [];
                return s_JoursCache;
            }
        }

        /// <summary>
        /// La date interne correspondant à cette semaine de travail. Ce sera la date donnée en entrée du constructeur qui définira cette date interne.
        /// </summary>
        private DateTime DateInterne { get; set; }
        /// <summary>
        /// Retourne la valeur de la semaine réduite à un identifiant unique tenant compte des jours fériés paramètrés.
        /// </summary>
        private string SemaineUniqueID => "{0}¤[{1}]¤[{2}]".ToFormatInvariant(NotationISO, TypeCalendrier, JoursTravail);


        /// <summary>
        /// Equality goes through Equals, so the calendar type and the working days count as well as
        /// the ISO year and week.
        /// </summary>
        public static bool operator !=(Semaine? sem1, Semaine? sem2)
        {
            if (sem1 is null)
                return sem2 is not null;
            if (sem2 is null)
                return true;
            return !Equals(sem1, sem2);
        }
        public static bool operator <(Semaine? sem1, Semaine? sem2)
        {
            // Any comparison with a null operand returns false. This means a < b and b >= a can
            // both be false.
            if (sem1 is null)
                return false;
            if (sem2 is null)
                return false;
            return sem1.ToSortableNumber() < sem2.ToSortableNumber();
        }
        public static bool operator <=(Semaine? sem1, Semaine? sem2)
        {
            if (sem1 is null)
                return false;
            if (sem2 is null)
                return false;
            return sem1.ToSortableNumber() <= sem2.ToSortableNumber();
        }
        public static bool operator ==(Semaine? sem1, Semaine? sem2)
        {
            if (sem1 is null && sem2 is not null)
                return false;
            if (sem1 is null && sem2 is null)
                return true;
            if (sem1 is not null && sem2 is null)
                return false;
            return Equals(sem1, sem2);
        }
        public static bool operator >(Semaine? sem1, Semaine? sem2)
        {
            if (sem1 is null)
                return false;
            if (sem2 is null)
                return false;
            return sem1.ToSortableNumber() > sem2.ToSortableNumber();
        }
        public static bool operator >=(Semaine? sem1, Semaine? sem2)
        {
            if (sem1 is null)
                return false;
            if (sem2 is null)
                return false;
            return sem1.ToSortableNumber() >= sem2.ToSortableNumber();
        }
        /// <summary>
        /// Liste de toutes les semaines d'une année.
        /// </summary>
        /// <param name="year">Chaine représentant l'année (yyyy)</param>
        public static ReadOnlySemaineCollection GetAllWeekOfYear(int year)
        {
            Annee leAn = new(year);
            return GetAllWeekOfYear(leAn);
        }

        /// <summary>
        /// Liste de toutes les semaines d'une année.
        /// </summary>
        /// <param name="year">Année</param>
        public static ReadOnlySemaineCollection GetAllWeekOfYear(Annee year)
        {
            // The range spans the year's first and last days, so the first and last entries can be
            // weeks numbered in the adjacent ISO year.
            return year != null
                ? GetWeeks(year.PremierJour, year.DernierJour)
                : throw new ArgumentNullException(nameof(year));
        }

        /// <summary>
        /// Liste des semaines comprises entre une date et aujourd'hui.
        /// </summary>
        /// <param name="fromDate">Date de début</param>
        public static ReadOnlySemaineCollection GetWeeks(DateTime fromDate)
        {
            // DateTime.MinValue is treated as "no date" and reported as a null argument.
            return fromDate == default
                ? throw new ArgumentNullException(nameof(fromDate))
                : GetWeeks(fromDate, DateTime.Now);
        }

        /// <summary>
        /// Retourne la liste des semaines comprises entre deux dates.
        /// </summary>
        /// <param name="fromDate">Date de début</param>
        /// <param name="toDate">Date de fin</param>
        /// <exception cref="ArgumentNullException"></exception>
        /// <exception cref="ArgumentException"></exception>
        public static ReadOnlySemaineCollection GetWeeks(DateTime fromDate, DateTime toDate)
        {
            // Validation des paramètres
            if (fromDate == default)
            {
                throw new ArgumentNullException(nameof(fromDate));
            }
            if (toDate == default)
            {
                throw new ArgumentNullException(nameof(toDate));
            }
            // Years below 100 are refused here so that no Semaine constructor is reached with a
            // date InitializeVariables would reject.
            if (fromDate.Year < 100)
            {
                throw new ArgumentException(CB_TimeDateHelpers.Semaine_GetWeeks_YearBegin_ArgumentException);
            }
            if (toDate.Year < 100)
            {
                throw new ArgumentException(CB_TimeDateHelpers.Semaine_GetWeeks_YearEnd_ArgumentException);
            }
            if (fromDate > toDate)
            {
                throw new ArgumentException(CB_TimeDateHelpers.Semaine_GetWeeks_ArgumentException.ToFormatInvariant(fromDate.ToShortDateString(), toDate.ToShortDateString()));
            }
            // Crée deux objets "Semaine"
            Semaine semDebut = new(fromDate);
            Semaine semFin = new(toDate);
            // Every listed week uses the default calendar and Monday to Friday working days,
            // whatever the caller uses elsewhere.
            Semaine semCourante = semDebut;
            List<Semaine> list = [];

            // Construit la liste
            while (semCourante <= semFin)
            {
                list.Add(semCourante);
                // The next week starts the day after Sunday, so this moves exactly one Monday
                // forward and crosses ISO year boundaries correctly.
                semCourante = new Semaine(semCourante.DernierJour.AddDays(1));
            }
            // Retourne le résultat
            return new ReadOnlySemaineCollection(list);
        }

        /// <summary>
        /// Comparaison entre un objet Semaine et cette instance.
        /// </summary>
        /// <param name="other">Instance du même type à comparer</param>
        /// <exception cref="ArgumentNullException"></exception>
        public int CompareTo(Semaine? other)
        {
            // Ordinal text comparison orders correctly because years and weeks are zero-padded to
            // a fixed width. Unlike Equals, it ignores calendar and working days.
            return other is null
                ? throw new ArgumentNullException(nameof(other))
                : string.Compare(NotationISO, other.NotationISO, StringComparison.OrdinalIgnoreCase);
        }
        /// <summary>
        /// Détermine appartenance d'une date dans cette semaine.
        /// </summary>
        /// <param name="dt">Date à vérifier</param>
        /// <exception cref="ArgumentNullException"></exception>
        public bool Contains(DateTime dt)
        {
            if (dt == default)
            {
                throw new ArgumentNullException(nameof(dt));
            }

            // The week's bounds are compared by date only, so any time from Monday through Sunday
            // falls inside the week.
            return PremierJour.Date <= dt && dt.Date <= DernierJour.Date;
        }
        /// <summary>
        /// Vérifie si le numéro de jour est compris dans cette semaine.
        /// </summary>
        /// <param name="day">Numéro du jour de 1 à 31</param>
        public bool ContainsDay(int day)
        {
            return ContainsDay(day, 0);
        }
        /// <summary>
        /// Vérifie si le numéro de jour est compris dans cette semaine, avec décalage potentiel.
        /// </summary>
        /// <param name="day">Numéro du jour de 1 à 31</param>
        /// <param name="decalage">Décalage possible</param>
        /// <exception cref="ArgumentException"></exception>
        public bool ContainsDay(int day, int decalage)
        {
            if (day is < 1 or > 31)
            {
                throw new ArgumentException(CB_TimeDateHelpers.Semaine_DayNumber_ArgumentException.ToFormatInvariant(day));
            }
            if (decalage is < -6 or > 6)
            {
                throw new ArgumentException(CB_TimeDateHelpers.Semaine_Decalage_ArgumentException);
            }

            // The offset slides the whole seven-day window. For example, an offset of -2 checks
            // Saturday through Friday instead of Monday through Sunday.
            DateTime current = PremierJour.AddDays(decalage);
            while (current <= DernierJour.AddDays(decalage))
            {
                // Only the day of the month is matched, so a window that spans two months can hit
                // either month's day.
                if (current.Day == day)
                    return true;
                current = current.AddDays(1);
            }
            return false;
        }
        /// <summary>
        /// Définissez cette opération pour comparaison entre valeur.
        /// </summary>
        /// <param name="obj">Objet à comparer</param>
        public override bool Equals(object? obj)
        {
            // Equality compares the text ID, which combines the ISO notation with the calendar
            // type and the text form of the working days.
            return obj is Semaine sem && SemaineUniqueID == sem.SemaineUniqueID;
        }
        /// <summary>
        /// Récupère la date correspondant au jour demandé.
        /// </summary>
        /// <param name="day">Numéro du jour de 1 à 31</param>
        /// <exception cref="ArgumentException"></exception>
        public DateTime GetDay(int day)
        {
            return GetDay(day, 0);
        }
        /// <summary>
        /// Récupère la date correspondant au jour demandé, avec décalage potentiel.
        /// </summary>
        /// <param name="day">Numéro du jour compris entre 1 et 31.</param>
        /// <param name="decalage">Décalage en jour possible à pratiquer.</param>
        /// <exception cref="ArgumentException"></exception>
        public DateTime GetDay(int day, int decalage)
        {
            if (day is < 1 or > 31)
            {
                throw new ArgumentException(CB_TimeDateHelpers.Semaine_DayNumber_ArgumentException.ToFormatInvariant(day));
            }
            if (decalage is < -6 or > 6)
            {
                throw new ArgumentException(CB_TimeDateHelpers.Semaine_Decalage_ArgumentException);
            }

            DateTime current = PremierJour.AddDays(decalage);
            while (current <= DernierJour.AddDays(decalage))
            {
                if (current.Day == day)
                    return current;
                current = current.AddDays(1);
            }
            // Reached when no date in the seven-day window has that day of the month.
            throw new InvalidOperationException(CB_TimeDateHelpers.Semaine_GetDay_InvalidOperationtException.ToFormatInvariant(day));
        }
        /// <summary>
        /// Retourne le jour correspondant dans cette semaine.
        /// </summary>
        /// <param name="day">Jour à traiter</param>
        /// <exception cref="ArgumentException"></exception>
        public DateTime GetDayOfWeek(DayOfWeek day)
        {
            return day switch
            {
                DayOfWeek.Monday => PremierJour,
                DayOfWeek.Tuesday => PremierJour.AddDays(1),
                DayOfWeek.Wednesday => PremierJour.AddDays(2),
                DayOfWeek.Thursday => PremierJour.AddDays(3),
                DayOfWeek.Friday => PremierJour.AddDays(4),
                DayOfWeek.Saturday => PremierJour.AddDays(5),
                DayOfWeek.Sunday => PremierJour.AddDays(6),
                _ => throw new ArgumentException(CB_TimeDateHelpers.Semaine_GetDayOfWeek_ArgumentException.ToFormatInvariant(day)),
            };
        }
        /// <summary>
        /// Retourne une information de hashcode pour cette semaine.
        /// </summary>
        /// <returns>Int</returns>
        public override int GetHashCode()
        {
            // The working days are hashed through WorkingDays.GetHashCode, which depends on their
            // order, while equality uses the sorted ToString. The same days given in a different
            // order compare equal but can hash differently.
            return HashCode.Combine(TypeCalendrier, JoursTravail, NumeroSemaine, NumeroAnnee);
        }
        /// <summary>
        /// Notation ISO sous la forme {YYYY}-W{ww}
        /// </summary>
        public override string ToString()
        {
            return NotationISO;
        }

        /// <summary>
        /// Calcule le nombre de jours ouvrés et ouvrables pour une semaine.
        /// </summary>
        /// <param name="week">Semaine à traiter</param>
        private static StatsJours CompteJoursOuvr(Semaine week)
        {
            StatsJours stats = new()
            {
                NbJoursOuvrables = 0,
                NbJoursOuvres = 0
            };
            // Visits all seven days from Monday through Sunday, so each count is between 0 and 7.
            for (DateTime current = week.PremierJour; current <= week.DernierJour; current = current.AddDays(1))
            {
                if (Jour.EstJourOuvrable(current, week.TypeCalendrier))
                    stats.NbJoursOuvrables += 1;
                if (Jour.EstJourOuvre(current, week.TypeCalendrier, week.JoursTravail))
                    stats.NbJoursOuvres += 1;
            }
            return stats;
        }

        /// <summary>
        /// Retourne le nombre de jours ouvrés et le nombre de jours ouvrables correspondant à la semaine en entrée.
        /// </summary>
        /// <param name="w">Semaine à traiter</param>
        [System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage]
        private static StatsJours GetStatsJour(Semaine w)
        {
            // Crée un mini verrou pour éviter les ajouts concomitants dans le cache des jours.
            lock (s_CacheLock)
            {
                if (!JourCache.ContainsKey(w.SemaineUniqueID))
                {
                    JourCache.Add(w.SemaineUniqueID, CompteJoursOuvr(w));
                }
                return JourCache[w.SemaineUniqueID];
            }
        }

        /// <summary>
        /// Initialise les variables pour la semaine basée sur un objet date.
        /// </summary>
        /// <param name="dt">Date</param>
        /// <param name="cal">Type de calendrier</param>
        /// <param name="jourTravail">Liste des jours travaillés</param>
        /// <exception cref="ArgumentNullException"></exception>
        /// <exception cref="ArgumentException"></exception>
        [System.Diagnostics.CodeAnalysis.MemberNotNull(nameof(JoursTravail))]
        private void InitializeVariables(DateTime dt, TypeCalendrier cal, WorkingDays jourTravail)
        {
            // Vérifie la valeur en entrée
            if (dt == default)
            {
                throw new ArgumentNullException(nameof(dt));
            }
            // Only the two France calendars pass. NonDefini and any other value throw the same
            // message.
            switch (cal)
            {
                case TypeCalendrier.NonDefini:
                    throw new ArgumentException(CB_TimeDateHelpers.Semaine_InitializeVariables_Calendar_ArgumentException.ToFormatInvariant(cal));
                default:
                    throw new ArgumentException(CB_TimeDateHelpers.Semaine_InitializeVariables_Calendar_ArgumentException.ToFormatInvariant(cal));
                case TypeCalendrier.FranceAlsaceMoselle:
                case TypeCalendrier.FranceHorsAlsaceMoselle:

                    if (jourTravail == null)
                    {
                        throw new ArgumentNullException(nameof(jourTravail));
                    }

                    TypeCalendrier = cal;
                    // Week numbers come from the calendar this type maps to, combined with the
                    // Monday-first and four-day rules.
                    Calendar calc = Calendrier.GetCalendar(TypeCalendrier);
                    JoursTravail = jourTravail;

                    // Vérifie les valeurs de la date
                    if (dt.Year < 100)
                    {
                        throw new ArgumentException(CB_TimeDateHelpers.Semaine_InitializeVariables_Year_ArgumentException);
                    }
                    DateInterne = dt;
                    int iAnnee = dt.Year;
                    int iMois = dt.Month;
                    int iJour = dt.Day;

                    // Calcul du N° de la semaine pour le jour demandé
                    NumeroSemaine = calc.GetWeekOfYear(DateInterne, WEEK_RULE, FIRST_DAY_OF_WEEK);
                    // Assumes the week belongs to the date's own year until the January and
                    // late-December adjustments below.
                    NumeroAnnee = iAnnee;

                    // Calcul du N° de la semaine pour le 28 décembre, qui est toujours dans la dernière semaine d'une année - Norme ISO 8601 - DIN 1355-1
                    int iNbSemaineFinAnnee = calc.GetWeekOfYear(new DateTime(iAnnee, 12, 28), WEEK_RULE, FIRST_DAY_OF_WEEK);
                    if (iMois == 1)
                    {
                        // Si on est en début d'année
                        // Teste si le N° de semaine est supérieur à 5, ce qui voudrait dire qu'on doit faire partie de la dernière semaine de l'année passée, d'où la décrémentation
                        // Dans ce cas le N° 53 est là à titre indicatif seulement.
                        if (NumeroSemaine > 5)
                            NumeroAnnee = iAnnee - 1;
                    }
                    else if (iMois == 12 && iJour >= 29)
                    {
                        // Si on est en fin d'année
                        // Teste s'il faut initialiser le N° de semaine à 1 et donc incrémenter le numéro d'année
                        if ((iNbSemaineFinAnnee != NumeroSemaine))
                        {
                            NumeroSemaine = 1;
                            NumeroAnnee = iAnnee + 1;
                        }
                    }

                    // Steps back to Monday, keeping the time of day from the input date.
                    if (DateInterne.DayOfWeek == DayOfWeek.Monday)
                    {
                        PremierJour = DateInterne;
                    }
                    else if (DateInterne.DayOfWeek == DayOfWeek.Tuesday)
                    {
                        PremierJour = DateInterne.AddDays(-1);
                    }
                    else if (DateInterne.DayOfWeek == DayOfWeek.Wednesday)
                    {
                        PremierJour = DateInterne.AddDays(-2);
                    }
                    else if (DateInterne.DayOfWeek == DayOfWeek.Thursday)
                    {
                        PremierJour = DateInterne.AddDays(-3);
                    }
                    else if (DateInterne.DayOfWeek == DayOfWeek.Friday)
                    {
                        PremierJour = DateInterne.AddDays(-4);
                    }
                    else if (DateInterne.DayOfWeek == DayOfWeek.Saturday)
                    {
                        PremierJour = DateInterne.AddDays(-5);
                    }
                    else
                    {
                        PremierJour = DateInterne.AddDays(-6);
                    };
                    break;
            }
        }
        /// <summary>
        /// Initialise les variables de cette classe pour une semaine donnée.
        /// </summary>
        /// <param name="iAnnee">Année au format yyyy</param>
        /// <param name="iSemaine">Numéro de semaine compris entre 1 et 53 selon l'année</param>
        /// <param name="cal">Type de calendrier</param>
        /// <param name="jourTravail">Jours travaillés</param>
        /// <exception cref="ArgumentException"></exception>
        [System.Diagnostics.CodeAnalysis.MemberNotNull(nameof(JoursTravail))]
        private void InitializeVariables(int iAnnee, int iSemaine, TypeCalendrier cal, WorkingDays jourTravail)
        {
            // The upper limit of 9999 also keeps 4 January and the week arithmetic within
            // DateTime's range.
            if (iAnnee is < 100 or > 9999)
            {
                throw new ArgumentException(CB_TimeDateHelpers.Semaine_InitializeVariables_Year_ArgumentException);
            }

            Annee an = new(iAnnee);
            int iNbSemaines = an.NombreSemaines;
            if (iSemaine < 1 || iSemaine > iNbSemaines)
            {
                throw new ArgumentException(CB_TimeDateHelpers.Semaine_InitializeVariables_Week_ArgumentException.ToFormatInvariant(iNbSemaines, iAnnee));
            }

            // Calcul de la semaine 1.
            Semaine sem1ere = new(new DateTime(iAnnee, 1, 4));
            // For example, week 10 is 63 days after the Monday of week 1.
            DateTime jourRef = sem1ere.PremierJour.AddDays(7 * (iSemaine - 1));

            // On initialise avec le lundi repéré comme première journée de la semaine
            InitializeVariables(jourRef, cal, jourTravail);
        }

        /// <summary>
        /// Retourne une mise en forme numérique de l'année et du numéro de semaine pour trie à affichage.
        /// </summary>
        /// <remarks>A utiliser dans un contexte visuel de tri seulement sans formattage</remarks>
        private int ToSortableNumber()
        {
            // Multiplying by 100 keeps weeks 1 to 53 inside each year. For example, 2024-W07
            // becomes 202407.
            return NumeroAnnee * 100 + NumeroSemaine;
        }

        [Serializable]
        sealed class CacheJour : Dictionary<string, StatsJours> { }

        /// <summary>
        /// Permet de suivre les statistiques du nombre de jours travaillés (Ouvrés), le nombre de jours ouvrables.
        /// </summary>
        sealed class StatsJours
        {
            /// <summary>
            /// Retourne ou définit le nombre de jours ouvrables.
            /// </summary>
            public int NbJoursOuvrables { get; set; }
            /// <summary>
            /// Retoure ou définit le nombre de jours ouvrés.
            /// </summary>
            public int NbJoursOuvres { get; set; }
        }
    }

    /// <summary>
    /// Méthodes utilitaires pour <see cref="TimeOnly"/>.
    /// </summary>
    public static class TimeOnlyHelper
    {
        /// <summary>
        /// Retourne l'heure actuelle.
        /// </summary>
        public static TimeOnly Now => TimeOnly.FromDateTime(DateTime.Now);

        /// <summary>
        /// Crée une instance <see cref="TimeOnly"/> à partir d'un champ d'une ligne de données.
        /// </summary>
        public static TimeOnly FromDB(DataRow dRow, string fieldName)
        {
            ArgumentNullException.ThrowIfNull(dRow);
            ArgumentException.ThrowIfNullOrWhiteSpace(fieldName);

            if (dRow.IsNull(fieldName))
                return default;
            // A non-null value must be a DateTime, and only its time part is kept. A null value
            // gives midnight.
            DateTime dt = (DateTime)dRow[fieldName];
            return TimeOnly.FromDateTime(dt);
        }
    }

    /// <summary>
    /// Représente les jours de la semaine travaillés pour une condition de travail.
    /// </summary>
    public sealed class WorkingDays : Collection<DayOfWeek>
    {
        // Stockage statique des noms pour éviter les redondances en RAM
        private static readonly DaysDictionary s_DaysDictionary = new();

        // Classe interne initialisant les noms abrégés des jours
        private sealed class DaysDictionary : Dictionary<DayOfWeek, string>
        {
            public DaysDictionary()
            {
                Add(DayOfWeek.Sunday, "Sun");
                Add(DayOfWeek.Monday, "Mon");
                Add(DayOfWeek.Tuesday, "Tue");
                Add(DayOfWeek.Wednesday, "Wed");
                Add(DayOfWeek.Thursday, "Thu");
                Add(DayOfWeek.Friday, "Fri");
                Add(DayOfWeek.Saturday, "Sat");
            }
        }

        /// <summary>
        /// Constructeur simplifié acceptant les jours en paramètres variables.
        /// </summary>
        public WorkingDays(params DayOfWeek[] days)
        {
            // An empty list is reported as a null argument. Duplicate days are kept as given.
            if (days.Length == 0)
                throw new ArgumentNullException(nameof(days));

            foreach (var day in days)
                this.Add(day);
        }

        /// <summary>
        /// Tous les jours de la semaine.
        /// </summary>
        public static WorkingDays All => new(
            DayOfWeek.Monday,
            DayOfWeek.Tuesday,
            DayOfWeek.Wednesday,
            DayOfWeek.Thursday,
            DayOfWeek.Friday,
            DayOfWeek.Saturday,
            DayOfWeek.Sunday);

        /// <summary>
        /// Jours ouvrés du lundi au vendredi.
        /// </summary>
        public static WorkingDays LundiVendredi => new(
            DayOfWeek.Monday,
            DayOfWeek.Tuesday,
            DayOfWeek.Wednesday,
            DayOfWeek.Thursday,
            DayOfWeek.Friday);

        /// <summary>
        /// Jours de week-end.
        /// </summary>
        public static WorkingDays WeekEnd => new(
            DayOfWeek.Saturday,
            DayOfWeek.Sunday);

        public override int GetHashCode()
        {
            // Both the day order and the count change the hash.
            int hash = 17;
            foreach (var day in this.Items)
                hash = HashCode.Combine(hash, day);
            hash = HashCode.Combine(hash, this.Count);
            return hash;
        }

        public override string ToString()
        {
            var sb = new StringBuilder();
            // Sorted by enum value, so Sunday comes first. For example, All prints
            // "Sun-Mon-Tue-Wed-Thu-Fri-Sat".
            foreach (var day in this.Items.OrderBy(x => (int)x))
            {
                if (sb.Length > 0)
                    sb.Append('-');
                sb.Append(s_DaysDictionary[day]);
            }
            return sb.ToString();
        }
    }
}
