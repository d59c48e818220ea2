using System;
using System.Text.RegularExpressions;
using System.Runtime.Serialization;
using System.Security;
using GallaTor.Objets.Core;

using StringExtensions = GallaTor.Extensions.StringExtensions;

namespace GallaTor.Objets.References
{
    /// <summary>
    /// A calendar week identified by ISO year and week number, bound to a calendar type and a set
    /// of working days. Equality also takes the calendar and the working days into account, while
    /// the ordering operators compare only year and week.
    /// </summary>
    [Serializable()]
    public class Semaine : SerializableObject, IComparable<Semaine>, ICopyable<Semaine>
    {
        #region Variables protected

        // Externes
        public TypeCalendrier TypeCalendrier { get; private set; }
        public WorkingDays JoursTravail { get; private set; }
        public int NumeroSemaine { get; private set; }
        public int NumeroAnnee { get; private set; }

        #endregion
        #region Propriétés

        /// <summary>
        /// Identifiant unique de semaine utilisé notamment pour stocker
        /// des statistiques concernant cette dernière
        /// </summary>
        private string SemaineUniqueID
        {
            get
            {
                // The key combines the ISO notation, the calendar and the working days, so the
                // same week under two calendars or two sets of working days is cached and compared
                // separately.
                return StringExtensions.ToFormatInvariant("{0}¤[{1}]¤[{2}]",
                    this.NotationISO, this.TypeCalendrier, this.JoursTravail.ToString());
            }
        }

        /// <summary>
        /// Retourne le numéro de la semaine suivant la norme ISO8601
        /// </summary>
        /// <value>Notation ISO8601 de la semaine courante</value>
        public string NotationISO
        {
            get
            {
                // Zero-padding keeps the string sortable, for example year 2015 week 3 gives
                // "2015-W03", which CompareTo relies on.
                return StringExtensions.ToFormatInvariant("{0:D4}-W{1:D2}", this.NumeroAnnee, this.NumeroSemaine);
            }
        }

        /// <summary>
        /// Retourne le premier jour de la semaine courante,
        /// qui peut être Lundi ou Samedi, en fonction du calendrier
        /// </summary>
        /// <value>Date du premier jour de la semaine courante</value>
        public DateTime PremierJour { get; private set; }

        /// <summary>
        /// Retourne le dernier jour de la semaine courante,
        /// qui peut être Dimanche ou Vendredi, en fonction du calendrier
        /// </summary>
        /// <value>Date du dernier jour de la semaine courante</value>
        public DateTime DernierJour
        {
            get
            {
                // Always seven days after PremierJour, so a week starting Monday ends on Sunday.
                return this.PremierJour.AddDays(6);
            }
        }

        /// <summary>
        /// Retourne le nombre de jours ouvrables dans la semaine
        /// </summary>
        /// <value>Le nombre de jours ouvrables</value>
        public int NombreJoursOuvrables
        {
            get
            {
                // Counts are computed once per SemaineUniqueID and then read from a static cache.
                StatsJours joursOuvertsFermes = GetStatsJour(this);
                return joursOuvertsFermes.NbJoursOuvrables;
            }
        }

        /// <summary>
        /// Retourne le nombre de jours ouvrés dans la semaine
        /// </summary>
        /// <value>Le nombre de jours ouvrés</value>
        public int NombreJoursOuvres
        {
            get
            {
                StatsJours joursOuvertsFermes = GetStatsJour(this);
                return joursOuvertsFermes.NbJoursOuvres;
            }
        }

        public SituationTemporelle Situation
        {
            get
            {
                // Built from DateTime.Now with the default calendar and working days, so only year
                // and week matter here, since the ordering operators ignore both.
                Semaine weekNow = CurrentWeek;
                if (this < weekNow)
                {
                    return SituationTemporelle.Passe;
                }
                else if (this <= weekNow)
                {
                    return SituationTemporelle.Present;
                }
                else
                {
                    return SituationTemporelle.Futur;
                }
            }
        }

        #endregion
        #region ISerializable Members

        /// <summary>
        /// Only the base constructor runs here; it restores the fields written by
        /// InternalSerializeOwnedData through InternalDeserializeOwnedData.
        /// </summary>
        protected Semaine(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        [SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        private DateTime _dateInterne;

        #region Serialization Override

        /// <summary>
        /// The write order must match InternalDeserializeOwnedData exactly; reordering or inserting
        /// a field breaks any data that is already stored.
        /// </summary>
        protected override void InternalSerializeOwnedData(GallaTor.FastSerializer.SerializationWriter writer, object context)
        {
            base.InternalSerializeOwnedData(writer, context);

            // Typage de la properties au passage, afin de passer facilement
            // en optimized (et de gagner de la place)
            writer.WriteOptimized((int)this.TypeCalendrier);
            writer.WriteObject(this.JoursTravail);
            writer.WriteOptimized(this.NumeroSemaine);
            writer.WriteOptimized(this.NumeroAnnee);
            writer.WriteOptimized(this.PremierJour);
            // The original date is kept as well as PremierJour, so a deserialized instance keeps
            // the date it was built from.
            writer.WriteOptimized(_dateInterne);
        }

        protected override void InternalDeserializeOwnedData(GallaTor.FastSerializer.SerializationReader reader, object context)
        {
            base.InternalDeserializeOwnedData(reader, context);

            // Typage de la properties au passage, afin de passer facilement
            // en optimized (et de gagner de la place)
            this.TypeCalendrier = (TypeCalendrier)reader.ReadOptimizedInt32();
            // Read in the same order the values were written.
            this.JoursTravail = (WorkingDays)reader.ReadObject();
            this.NumeroSemaine = reader.ReadOptimizedInt32();
            this.NumeroAnnee = reader.ReadOptimizedInt32();
            this.PremierJour = reader.ReadOptimizedDateTime();
            _dateInterne = reader.ReadOptimizedDateTime();
        }

        #endregion
        #endregion

        #region Implementation ICopyable<Semaine>
        /// <summary>
        /// Créer une copie de l'objet
        /// </summary>
        /// <returns>Une nouvelle instance de l'objet ayant les mêmes propriétés que l'original</returns>
        public new Semaine Copy()
        {
            return (Semaine)this.CopyCore();
        }
        #endregion
        #region Constructeurs

        /// <summary>
        /// Créer une nouvelle instance de la classe dont les variables internes
        /// seront initialisées en se basant sur le jour spécifié.
        /// Le calendrier FranceAlsaceMoselle est utilisé par défaut
        /// </summary>
        /// <param name="dt">Le jour</param>        
        /// <see cref="Calendrier"/>
        /// <exception cref="System.ArgumentNullException">dt est null</exception>
        public Semaine(Jour jour)
            : this(jour, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi)
        {
        }

        /// <summary>
        /// Créer une nouvelle instance de la classe dont les variables internes
        /// seront initialisées en se basant sur le jour spécifié
        /// </summary>
        /// <param name="jour">Le jour</param>        
        /// <param name="cal">Le calendrier à appliquer</param>
        /// <see cref="Calendrier"/>
        /// <exception cref="System.ArgumentNullException">dt est null</exception>
        public Semaine(Jour jour, TypeCalendrier cal)
            : this(jour, cal, WorkingDays.LundiVendredi)
        {
        }

        /// <summary>
        /// Créer une nouvelle instance de la classe dont les variables internes
        /// seront initialisées en se basant sur le jour spécifié
        /// </summary>
        /// <param name="jour">Le jour</param>        
        /// <param name="cal">Le calendrier à appliquer</param>
        /// <param name="jourTravail">Jours de travail</param>
        /// <see cref="Calendrier"/>
        /// <exception cref="System.ArgumentNullException">dt est null</exception>
        public Semaine(Jour jour, TypeCalendrier cal, WorkingDays jourTravail)
        {
            if (jour == null)
            {
                throw new ArgumentNullException("jour");
            }

            this.InitializeVariables(jour.Date, cal, jourTravail);
        }

        /// <summary>
        /// Créer une nouvelle instance de la classe dont les variables internes
        /// seront initialisées en se basant sur le jour spécifié.
        /// Le calendrier FranceAlsaceMoselle est utilisé par défaut
        /// </summary>
        /// <param name="dt">Le jour</param>        
        /// <see cref="Calendrier"/>
        /// <exception cref="System.ArgumentNullException">dt est null</exception>
        public Semaine(DateTime dt)
            : this(dt, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi)
        {
        }

        /// <summary>
        /// Créer une nouvelle instance de la classe dont les variables internes
        /// seront initialisées en se basant sur le jour spécifié
        /// </summary>
        /// <param name="dt">Le jour</param>        
        /// <param name="cal">Le calendrier à appliquer</param>
        /// <see cref="Calendrier"/>
        /// <exception cref="System.ArgumentNullException">dt est null</exception>
        public Semaine(DateTime dt, TypeCalendrier cal)
            : this(dt, cal, WorkingDays.LundiVendredi)
        {
        }

        /// <summary>
        /// Créer une nouvelle instance de la classe dont les variables internes
        /// seront initialisées en se basant sur le jour spécifié
        /// </summary>
        /// <param name="dt">Le jour</param>        
        /// <param name="cal">Le calendrier à appliquer</param>
        /// <param name="jourTravail">Jours de travail</param>
        /// <see cref="Calendrier"/>
        /// <exception cref="System.ArgumentNullException">dt est null</exception>
        public Semaine(DateTime dt, TypeCalendrier cal, WorkingDays jourTravail)
        {
            this.InitializeVariables(dt, cal, jourTravail);
        }

        /// <summary>
        /// Créer une nouvelle instance de la classe dont les variables internes
        /// seront initialisées en se basant sur la notation spécifiée
        /// Le calendrier FranceAlsaceMoselle est utilisé par défaut
        /// </summary>
        /// <param name="sSemaine">Semaine notée suivant le modèle AAAA-Www</param>
        /// <exception cref="System.ArgumentNullException">sSemaine est null</exception>
        /// <exception cref="System.ArgumentException">sSemaine n'est pas correctement formé</exception>
        public Semaine(string sSemaine)
            : this(sSemaine, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi)
        {
        }

        /// <summary>
        /// Créer une nouvelle instance de la classe dont les variables internes
        /// seront initialisées en se basant sur la notation spécifiée
        /// </summary>
        /// <param name="sSemaine">Semaine notée suivant le modèle AAAA-Www</param>
        /// <param name="cal">Le calendrier à appliquer</param>
        /// <see cref="Calendrier"/>
        /// <exception cref="System.ArgumentNullException">sSemaine est null</exception>
        /// <exception cref="System.ArgumentException">sSemaine n'est pas correctement formé</exception>
        public Semaine(string sSemaine, TypeCalendrier cal)
            : this(sSemaine, cal, WorkingDays.LundiVendredi)
        {
        }

        /// <summary>
        /// Créer une nouvelle instance de la classe dont les variables internes
        /// seront initialisées en se basant sur la notation spécifiée
        /// </summary>
        /// <param name="sSemaine">Semaine notée suivant le modèle AAAA-Www</param>
        /// <param name="cal">Le calendrier à appliquer</param>
        /// <param name="jourTravail">Jours de travail</param>
        /// <see cref="Calendrier"/>
        /// <exception cref="System.ArgumentNullException">sSemaine est null</exception>
        /// <exception cref="System.ArgumentException">sSemaine n'est pas correctement formé</exception>
        public Semaine(string sSemaine, TypeCalendrier cal, WorkingDays jourTravail)
        {
            // Whitespace-only input is also reported as ArgumentNullException rather than as a
            // format error.
            if (string.IsNullOrWhiteSpace(sSemaine))
            {
                throw new ArgumentNullException("sSemaine");
            }

            // Only the exact form "YYYY-Www" is accepted. A week like "W00" or "W99" passes here
            // and is rejected later against Annee.NombreSemaines.
            if (!Regex.IsMatch(sSemaine, @"^\d{4}-W\d{2}$"))
            {
                throw new ArgumentException(
                    StringExtensions.ToFormatInvariant(CB_Objets_References.Semaine_New_WeekString_ArgumentException, sSemaine));
            }

            int iAnnee = int.Parse(sSemaine.Substring(0, 4));
            // Offset 6 skips the "YYYY-W" prefix, so "2015-W03" gives year 2015 and week 3.
            int iSemaine = int.Parse(sSemaine.Substring(6, 2));

            this.InitializeVariables(iAnnee, iSemaine, cal, jourTravail);
        }

        /// <summary>
        /// Créer une nouvelle instance de la classe dont les variables internes
        /// seront initialisées en se basant sur les valeurs spécifiées
        /// Le calendrier FranceAlsaceMoselle est utilisé par défaut
        /// </summary>
        /// <param name="iAnnee">Année</param>
        /// <param name="iSemaine">Semaine courante comprise entre 1 et la valeur retournée par Annee.NombreSemaines</param>
        /// <exception cref="System.ArgumentNullException">iAnnee ou isemaine sont null</exception>
        /// <exception cref="System.ArgumentException">iAnnee < 100 ou iAnnee > 9999 ou iSemaine non comprise suivant le critère ci-dessus pour la valeur donnée dans iAnnee</exception>
        public Semaine(int iAnnee, int iSemaine)
            : this(iAnnee, iSemaine, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi)
        {
        }

        /// <summary>
        /// Créer une nouvelle instance de la classe dont les variables internes
        /// seront initialisées en se basant sur les valeurs spécifiées
        /// </summary>
        /// <param name="iAnnee">Année</param>
        /// <param name="iSemaine">Semaine courante comprise entre 1 et la valeur retournée par Annee.NombreSemaines</param>
        /// <param name="cal">Le calendrier à appliquer</param>
        /// <see cref="Calendrier"/>
        /// <exception cref="System.ArgumentNullException">iAnnee ou isemaine sont null</exception>
        /// <exception cref="System.ArgumentException">iAnnee < 100 ou iAnnee > 9999 ou iSemaine non comprise suivant le critère ci-dessus pour la valeur donnée dans iAnnee</exception>
        public Semaine(int iAnnee, int iSemaine, TypeCalendrier cal)
            : this(iAnnee, iSemaine, cal, WorkingDays.LundiVendredi)
        {
        }

        /// <summary>
        /// Créer une nouvelle instance de la classe dont les variables internes
        /// seront initialisées en se basant sur les valeurs spécifiées
        /// </summary>
        /// <param name="iAnnee">Année</param>
        /// <param name="iSemaine">Semaine courante comprise entre 1 et la valeur retournée par Annee.NombreSemaines</param>
        /// <param name="cal">Le calendrier à appliquer</param>
        /// <param name="jourTravail">Jours de travail</param>
        /// <see cref="Calendrier"/>
        /// <exception cref="System.ArgumentNullException">iAnnee ou isemaine sont null</exception>
        /// <exception cref="System.ArgumentException">iAnnee < 100 ou iAnnee > 9999 ou iSemaine non comprise suivant le critère ci-dessus pour la valeur donnée dans iAnnee</exception>
        public Semaine(int iAnnee, int iSemaine, TypeCalendrier cal, WorkingDays jourTravail)
        {
            this.InitializeVariables(iAnnee, iSemaine, cal, jourTravail);
        }
        #endregion
        #region Méthodes privees

        /// <summary>
        /// Initialise les différents champs permettant l'accès aux
        /// différentes données de la semaine encodée dans la classe Semaine singleton
        /// </summary>
        /// <param name="dt">La date à tester</param>
        /// <param name="cal">Le calendrier à appliquer</param>
        /// <param name="jourTravail">Jours de travail</param>
        /// <exception cref="System.ArgumentNullException">dt est null</exception>
        private void InitializeVariables(DateTime dt, TypeCalendrier cal, WorkingDays jourTravail)
        {
            // default(DateTime) stands in for a missing value, because a DateTime cannot be null.
            if (dt == default(DateTime))
            {
                throw new ArgumentNullException("dt");
            }

            switch (cal)
            {
                case TypeCalendrier.NonDefini:
                    throw new ArgumentException(
                        StringExtensions.ToFormatInvariant(
                        CB_Objets_References.Semaine_InitializeVariables_Calendar_ArgumentException, cal));

                case TypeCalendrier.FranceAlsaceMoselle:
                case TypeCalendrier.FranceHorsAlsaceMoselle:

                    if (jourTravail == null)
                    {
                        throw new ArgumentNullException("jourTravail");
                    }

                    // Calendar and working days are assigned before the year check, so a failure
                    // that follows leaves them already changed on this instance.
                    TypeCalendrier = cal;
                    System.Globalization.Calendar calendrier = Calendrier.GetCalendar(this.TypeCalendrier);
                    JoursTravail = jourTravail;

                    // Years below 100 are refused here and in the year/week overload, which keeps
                    // four-digit ISO notation and ToSortableNumber consistent.
                    if (dt.Year < 100)
                    {
                        throw new ArgumentException(
                            CB_Objets_References.Semaine_InitializeVariables_Year_ArgumentException);
                    }

                    _dateInterne = dt;
                    int iAnnee = dt.Year;
                    int iMois = dt.Month;
                    int iJour = dt.Day;

                    // With FirstFourDayWeek and Monday, early January or late December days can
                    // get a week number that belongs to the neighbouring year, which the
                    // corrections below handle.
                    NumeroSemaine = calendrier.GetWeekOfYear(_dateInterne, WEEK_RULE, FIRST_DAY_OF_WEEK);
                    NumeroAnnee = iAnnee;

                    // Le 28 décembre est toujours dans la dernière semaine de l'année
                    int iMaxSemaineDec28 = calendrier.GetWeekOfYear(new DateTime(iAnnee, 12, 28),
                        WEEK_RULE, FIRST_DAY_OF_WEEK);

                    // A January date with a week above 5 belongs to the last week of the previous
                    // year, for example 1 January numbered 53 becomes week 53 of the year before.
                    if (iMois == 1)
                    {
                        // Si on est en janvier, ce cas peut se produire
                        // Avec le calendrier de France la semaine 01 commence le jeudi 01/01
                        if (NumeroSemaine > 5)
                        {
                            NumeroAnnee--;
                        }
                    }
                    else if (iMois == 12 & iJour >= 29)
                    {
                        // Si on est en décembre, ce cas peut se produire
                        // Et là, si le 28 décembre vaut 52 ou 53, la semaine en cours est et comptée
                        // dans l'année suivante et est donc la première de l'année suivante
                        if (iMaxSemaineDec28 != NumeroSemaine)
                        {
                            NumeroSemaine = 1;
                            NumeroAnnee++;
                        }
                    }

                    // Steps back to Monday whatever the calendar type, so PremierJour is always a
                    // Monday.
                    if (_dateInterne.DayOfWeek == DayOfWeek.Monday)
                    {
                        PremierJour = _dateInterne;
                    }
                    else if (_dateInterne.DayOfWeek == DayOfWeek.Tuesday)
                    {
                        PremierJour = _dateInterne.AddDays(-1);
                    }
                    else if (_dateInterne.DayOfWeek == DayOfWeek.Wednesday)
                    {
                        PremierJour = _dateInterne.AddDays(-2);
                    }
                    else if (_dateInterne.DayOfWeek == DayOfWeek.Thursday)
                    {
                        PremierJour = _dateInterne.AddDays(-3);
                    }
                    else if (_dateInterne.DayOfWeek == DayOfWeek.Friday)
                    {
                        PremierJour = _dateInterne.AddDays(-4);
                    }
                    else if (_dateInterne.DayOfWeek == DayOfWeek.Saturday)
                    {
                        PremierJour = _dateInterne.AddDays(-5);
                    }
                    else
                    {
                        PremierJour = _dateInterne.AddDays(-6);
                    }

                    PremierJour = PremierJour.Date;

                    break;

                default:
                    throw new ArgumentException(
                        StringExtensions.ToFormatInvariant(
                        CB_Objets_References.Semaine_InitializeVariables_Calendar_ArgumentException, cal));
            }
        }

        /// <summary>
        /// Initialise les différents champs permettant l'accès aux
        /// différentes données de la semaine encodée dans la classe Semaine singleton
        /// </summary>
        /// <param name="iAnnee">Année</param>
        /// <param name="iSemaine">Numéro de semaine</param>
        /// <param name="cal">Le calendrier à appliquer</param>
        /// <param name="jourTravail">Jours de travail</param>
        /// <exception cref="System.ArgumentException">iAnnee < 100 ou iAnnee > 9999 ou iSemaine non comprise suivant le critère ci-dessus pour la valeur donnée dans iAnnee</exception>
        private void InitializeVariables(int iAnnee, int iSemaine, TypeCalendrier cal, WorkingDays jourTravail)
        {
            if ((iAnnee < 100) || (iAnnee > 9999))
            {
                throw new ArgumentException(CB_Objets_References.Semaine_InitializeVariables_Year_ArgumentException);
            }

            // The upper week bound depends on the year, which can have 52 or 53 weeks.
            Annee annee = new Annee(iAnnee);
            int iNombreSemaines = annee.NombreSemaines;

            if ((iSemaine < 1) || (iSemaine > iNombreSemaines))
            {
                throw new ArgumentException(
                    StringExtensions.ToFormatInvariant(CB_Objets_References.Semaine_InitializeVariables_Week_ArgumentException, iNombreSemaines, iAnnee));
            }

            //La semaine 1 est toujours full dans l'année elle-même
            Semaine semainePreTest = new Semaine(new DateTime(iAnnee, 1, 4));
            // Example: week 3 starts 14 days after the Monday of week 1.
            DateTime dtSemaine = semainePreTest.PremierJour.AddDays(7 * (iSemaine - 1));

            this.InitializeVariables(dtSemaine, cal, jourTravail);
        }

        #endregion

        #region Méthodes publiques

        #region  IComparable Members

        /// <summary>
        /// Compare cette instance avec une autre dans l'optique de savoir si l'une est plus grande que l'autre
        /// </summary>
        /// <exception cref="System.ArgumentNullException">other est null</exception>
        public int CompareTo(Semaine other)
        {
            if (ReferenceEquals(other, null))
            {
                throw new ArgumentNullException("other");
            }

            // Ordinal string order equals chronological order only because the notation is
            // zero-padded to a fixed width.
            return string.Compare(this.NotationISO, other.NotationISO, StringComparison.OrdinalIgnoreCase);
        }

        #endregion

        #region Overriden Members

        /// <summary>
        /// Determines whether the specified System.Object is equal to the current System.Object.
        /// </summary>
        /// <param name="obj">The System.Object to compare with the current System.Object.</param>
        /// <returns>true if the specified System.Object is equal to the current System.Object;otherwise, false.</returns>
        public override bool Equals(object obj)
        {
            Semaine s2 = (obj as Semaine);

            if (ReferenceEquals(s2, null))
            {
                return false;
            }

            // Two weeks with the same number but different calendar or working days are not equal,
            // even though the < and > operators treat them as the same position.
            return this.SemaineUniqueID == s2.SemaineUniqueID;
        }

        /// <summary>
        /// Retourne le code de hachage de l'instance
        /// </summary>
        /// <returns>Une valeur représentant le code de hachage de l'instance</returns>
        public override int GetHashCode()
        {
            // Squaring the year spreads the year over more bits than a plain XOR with the week
            // number would; equal instances always give equal hashes, since every part of the
            // unique key is included.
            return (int)this.TypeCalendrier ^ this.JoursTravail.GetHashCode() ^ this.NumeroSemaine ^
                   this.NumeroAnnee ^ (this.NumeroAnnee * this.NumeroAnnee);
        }

        /// <summary>
        /// Retourne le numéro de la semaine
        /// </summary>
        /// <returns>Numero de la semaine suivant la notation ISO8601</returns>
        public override string ToString()
        {
            return this.NotationISO;
        }

        #endregion

        #region Public methods: Contains

        /// <summary>
        /// Retourne un jour de la semaine courante sous la forme d'un objet DateTime
        /// </summary>        
        /// <param name="day">Jour désiré</param>
        /// <returns>Un objet DateTime</returns>
        ///<exception cref="System.ArgumentException">day ne correspond pas à l'un des valeurs énumérées par DateTime.DayOfWeek</exception>
        public DateTime GetDayOfWeek(DayOfWeek day)
        {
            // Offsets assume PremierJour is a Monday, as set in InitializeVariables.
            DateTime dt;

            switch (day)
            {
                case DayOfWeek.Monday:
                    dt = this.PremierJour;
                    break;
                case DayOfWeek.Tuesday:
                    dt = this.PremierJour.AddDays(1);
                    break;
                case DayOfWeek.Wednesday:
                    dt = this.PremierJour.AddDays(2);
                    break;
                case DayOfWeek.Thursday:
                    dt = this.PremierJour.AddDays(3);
                    break;
                case DayOfWeek.Friday:
                    dt = this.PremierJour.AddDays(4);
                    break;
                case DayOfWeek.Saturday:
                    dt = this.PremierJour.AddDays(5);
                    break;
                case DayOfWeek.Sunday:
                    dt = this.PremierJour.AddDays(6);
                    break;
                default:
                    throw new ArgumentException(
                        StringExtensions.ToFormatInvariant(CB_Objets_References.Semaine_GetDayOfWeek_ArgumentException, day));
            }

            return dt;
        }

        /// <summary>
        /// Retourne un jour de la semaine courante suivant la position spécifiée dans la semaine en cours
        /// </summary>
        /// <param name="day">Le numéro de jour correspondant au numéro de jour dans le mois</param>
        /// <returns>un objet DateTime contenant la date du jour recherché</returns>
        /// <exception cref="System.ArgumentException">day non compris entre 1 et 31</exception>
        /// <exception cref="System.InvalidOperationException">day plus grand que le nombre de jours dans le mois</exception>
        public DateTime GetDay(int day)
        {
            return this.GetDay(day, 0);
        }

        /// <summary>
        /// Retourne un jour de la semaine courante suivant la position spécifiée dans la semaine en cours
        /// </summary>
        /// <param name="day">Le numéro de jour correspondant au numéro de jour dans le mois</param>
        /// <param name="decalage">Décalage appliqué à la semaine (cette dernière est alors considérée comme la semaine + x)</param>
        /// <returns>un objet DateTime contenant la date du jour recherché</returns>
        /// <exception cref="System.ArgumentException">day non compris entre 1 et 31 ou decalage non compris entre -6 et +6</exception>
        /// <exception cref="System.InvalidOperationException">day plus grand que le nombre de jours dans le mois</exception>
        public DateTime GetDay(int day, int decalage)
        {
            // Searches by day of month, so a week that crosses a month boundary can contain two
            // matching dates; the earliest one is returned.
            if ((day < 1) | (day > 31))
            {
                throw new ArgumentException(
                    StringExtensions.ToFormatInvariant(CB_Objets_References.Semaine_DayNumber_ArgumentException, day));
            }

            if ((decalage < -6) | (decalage > 6))
            {
                throw new ArgumentException(
                    CB_Objets_References.Semaine_Decalage_ArgumentException);
            }

            // The offset shifts the seven-day window, for example an offset of 2 searches
            // Wednesday through the following Tuesday.
            DateTime weekStart = this.PremierJour.AddDays(decalage);

            while (weekStart <= this.DernierJour.AddDays(decalage))
            {
                if (weekStart.Day == day)
                {
                    return weekStart;
                }

                weekStart = weekStart.AddDays(1);
            }

            // Reached when no date in the window has that day of month, for example day 31 in a
            // week made only of February days.
            throw new InvalidOperationException(
                StringExtensions.ToFormatInvariant(CB_Objets_References.Semaine_GetDay_InvalidOperationtException, day));
        }

        /// <summary>
        /// Vérifie si un objet DateTime donné est compris dans la semaine courante
        /// </summary>
        /// <param name="dt">Date à vérifier</param>
        /// <returns>true si compris dans la semaine courante, false sinon</returns>
        ///<exception cref="System.ArgumentNullException">dt est null</exception>
        public bool Contains(DateTime dt)
        {
            if (dt == default(DateTime))
            {
                throw new ArgumentNullException("dt");
            }

            // The end compares the date part only, so any time on DernierJour falls inside the
            // week.
            return ((this.PremierJour <= dt) & (dt.Date <= this.DernierJour));
        }

        /// <summary>
        /// Vérifie si un jour donné est contenu dans la semaine en cours
        /// </summary>
        /// <param name="day">Le numéro de jour correspondant au numéro de jour dans le mois</param>
        /// <returns>true si contenu dans la semaine courante, false sinon</returns>
        /// <exception cref="System.ArgumentException">day non compris entre 1 et 31</exception>
        public bool ContainsDay(int day)
        {
            return this.ContainsDay(day, 0);
        }

        /// <summary>
        /// Vérifie si un jour donné est contenu dans la semaine en cours
        /// </summary>
        /// <param name="day">Le numéro de jour correspondant au numéro de jour dans le mois</param>
        /// <param name="decalage">Décalage appliqué à la semaine (cette dernière est alors considérée comme la semaine + x)</param>
        /// <returns>true si contenu dans la semaine courante, false sinon</returns>
        /// <exception cref="System.ArgumentException">day non compris entre 1 et 31 ou decalage non compris entre -6 et +6</exception>
        public bool ContainsDay(int day, int decalage)
        {
            if ((day < 1) | (day > 31))
            {
                throw new ArgumentException(
                    StringExtensions.ToFormatInvariant(CB_Objets_References.Semaine_DayNumber_ArgumentException, day));
            }

            if ((decalage < -6) | (decalage > 6))
            {
                throw new ArgumentException(
                    CB_Objets_References.Semaine_Decalage_ArgumentException);
            }

            // Same window logic as GetDay, but it reports a miss with false instead of an
            // exception.
            DateTime weekStart = this.PremierJour.AddDays(decalage);

            while (weekStart <= this.DernierJour.AddDays(decalage))
            {
                if (weekStart.Day == day)
                {
                    return true;
                }

                weekStart = weekStart.AddDays(1);
            }

            return false;
        }

        #endregion

        #endregion
        #region Opérateurs

        /// <summary>
        /// Retourne un nombre au format YYYYWW à partir de
        /// la semaine courante
        /// </summary>
        /// <returns>Un entier correspondant à YYYYWW</returns>
        private int ToSortableNumber()
        {
            // Example: 2015 week 3 gives 201503; week numbers stay below 100, so the order is
            // preserved.
            return this.NumeroAnnee * 100 + this.NumeroSemaine;
        }

        /// <summary>
        /// Test l'égalité de deux semaines
        /// </summary>
        /// <param name="sem1">Semaine 1</param>
        /// <param name="sem2">Semaine 2</param>
        /// <returns>
        /// true si les deux semaines sont égales.
        /// false sinon
        /// </returns>
        public static bool operator ==(Semaine sem1, Semaine sem2)
        {
            // Null equals only null; two non-null values go through Equals and therefore the full
            // unique key.
            if (ReferenceEquals(sem1, null) & !ReferenceEquals(sem2, null))
            {
                return false;
            }

            if (ReferenceEquals(sem1, null) & ReferenceEquals(sem2, null))
            {
                return true;
            }

            if (!ReferenceEquals(sem1, null) & ReferenceEquals(sem2, null))
            {
                return false;
            }

            return (Equals(sem1, sem2));
        }

        /// <summary>
        /// Test l'inégalité de deux semaines
        /// </summary>
        /// <param name="sem1">Semaine 1</param>
        /// <param name="sem2">Semaine 2</param>
        /// <returns>
        /// true si les deux semaines ne sont pas égales.
        /// false sinon
        /// </returns>
        public static bool operator !=(Semaine sem1, Semaine sem2)
        {
            if (ReferenceEquals(sem1, null))
            {
                return !ReferenceEquals(sem2, null);
            }

            if (ReferenceEquals(sem2, null))
            {
                return true;
            }

            return !(Equals(sem1, sem2));
        }

        /// <summary>
        /// Test si une semaine est plus petite qu'une autre
        /// </summary>
        /// <param name="sem1">Semaine à comparer</param>
        /// <param name="sem2">Semaine à comparer</param>
        /// <returns>
        /// true si Semaine 1 est plus petite que semaine 2.
        /// false sinon
        /// </returns>
        public static bool operator <(Semaine sem1, Semaine sem2)
        {
            // Any null operand makes every ordering operator return false, so a < b and a >= b can
            // both be false.
            if (ReferenceEquals(sem1, null))
            {
                return false;
            }

            if (ReferenceEquals(sem2, null))
            {
                return false;
            }

            return (sem1.ToSortableNumber() < sem2.ToSortableNumber());
        }

        /// <summary>
        /// Test si une semaine est plus grande qu'une autre
        /// </summary>
        /// <param name="sem1">Semaine à comparer</param>
        /// <param name="sem2">Semaine à comparer</param>
        /// <returns>
        /// true si Semaine 1 est plus grande que semaine 2.
        /// false sinon
        /// </returns>
        public static bool operator >(Semaine sem1, Semaine sem2)
        {
            if (ReferenceEquals(sem1, null))
            {
                return false;
            }

            if (ReferenceEquals(sem2, null))
            {
                return false;
            }

            return (sem1.ToSortableNumber() > sem2.ToSortableNumber());
        }

        /// <summary>
        /// Test si une semaine est plus petite ou égale qu'une autre
        /// </summary>
        /// <param name="sem1">Semaine à comparer</param>
        /// <param name="sem2">Semaine à comparer</param>
        /// <returns>
        /// true si Semaine 1 est plus petite ou égale que semaine 2.
        /// false sinon
        /// </returns>
        public static bool operator <=(Semaine sem1, Semaine sem2)
        {
            if (ReferenceEquals(sem1, null))
            {
                return false;
            }

            if (ReferenceEquals(sem2, null))
            {
                return false;
            }

            return (sem1.ToSortableNumber() <= sem2.ToSortableNumber());
        }

        /// <summary>
        /// Test si une semaine est plus grande ou égale qu'une autre
        /// </summary>
        /// <param name="sem1">Semaine à comparer</param>
        /// <param name="sem2">Semaine à comparer</param>
        /// <returns>
        /// true si Semaine 1 est plus grande ou égale que semaine 2.
        /// false sinon
        /// </returns>
        public static bool operator >=(Semaine sem1, Semaine sem2)
        {
            if (ReferenceEquals(sem1, null))
            {
                return false;
            }

            if (ReferenceEquals(sem2, null))
            {
                return false;
            }

            return (sem1.ToSortableNumber() >= sem2.ToSortableNumber());
        }

        #endregion
        #region Méthodes statiques

        /// <summary>
        /// Retourne la semaine courante suivant le calendrier FranceAlsaceMoselle
        /// </summary>
        public static Semaine CurrentWeek
        {
            get
            {
                // Depends on the local clock, so results change around midnight and across week
                // boundaries.
                return new Semaine(DateTime.Now);
            }
        }

        /// <summary>
        /// Retourne toutes les semaines présentes dans l'année courante
        /// </summary>
        /// <param name="year">Année à tester</param>
        /// <returns>Un collection de semaines</returns>
        public static SemaineCollection GetAllWeekOfYear(int year)
        {
            Annee annee = new Annee(year);
            return GetAllWeekOfYear(annee);
        }

        /// <summary>
        /// Retourne toutes les semaines présentes dans l'année courante
        /// </summary>
        /// <param name="year">Année à tester</param>
        /// <returns>Un collection de semaines</returns>
        /// <exception cref="System.ArgumentNullException">year est null</exception> 
        public static SemaineCollection GetAllWeekOfYear(Annee year)
        {
            if (year == null)
            {
                throw new ArgumentNullException("year");
            }

            DateTime dtPremierJour = year.PremierJour;
            DateTime dtDernierJour = year.DernierJour;

            return GetWeeks(dtPremierJour, dtDernierJour);
        }

        /// <summary>
        /// Retourne les semaines présentes entre la date fournie et aujourd'hui
        /// </summary>
        /// <param name="fromDate">Première date</param>
        /// <returns>Un collection de semaines</returns>
        ///<exception cref="System.ArgumentNullException">fromDate est null</exception>
        ///<exception cref="System.ArgumentException">fromDate est dans plus de 100 ans dans le passé</exception>
        public static SemaineCollection GetWeeks(DateTime fromDate)
        {
            if (fromDate == default(DateTime))
            {
                throw new ArgumentNullException("fromDate");
            }

            // The range is end-inclusive: the current week is part of the result.
            return GetWeeks(fromDate, DateTime.Now);
        }

        /// <summary>
        /// Retourne les semaines présentes entre deux dates
        /// </summary>
        /// <param name="fromDate">Première date</param>
        /// <param name="toDate">Date de fin</param>
        /// <returns>Un collection de semaines</returns>
        ///<exception cref="System.ArgumentNullException">fromDate ou toDate sont null</exception>
        ///<exception cref="System.ArgumentException">fromDate ou toDate est dans plus de 100 ans dans le passé ou dans le futur</exception>
        public static SemaineCollection GetWeeks(DateTime fromDate, DateTime toDate)
        {
            if (fromDate == default(DateTime))
            {
                throw new ArgumentNullException("fromDate");
            }

            if (toDate == default(DateTime))
            {
                throw new ArgumentNullException("toDate");
            }

            if (fromDate.Year < 100)
            {
                throw new ArgumentException(
                    CB_Objets_References.Semaine_GetWeeks_YearBegin_ArgumentException);
            }

            if (toDate.Year < 100)
            {
                throw new ArgumentException(
                    CB_Objets_References.Semaine_GetWeeks_YearEnd_ArgumentException);
            }

            // An empty range is refused rather than returned as an empty collection.
            if (fromDate > toDate)
            {
                throw new ArgumentException(
                    StringExtensions.ToFormatInvariant(CB_Objets_References.Semaine_GetWeeks_ArgumentException, fromDate.ToShortDateString(), toDate.ToShortDateString()));
            }

            SemaineCollection weeks = SemaineCollection.NewInstance();
            Semaine semaineFrom = new Semaine(fromDate);
            Semaine semaineTo = new Semaine(toDate);
            Semaine currentWeek = semaineFrom;

            // Each step begins a new week on the day after DernierJour, so weeks are never skipped
            // or repeated. Results always use the default calendar and working days.
            while (currentWeek <= semaineTo)
            {
                weeks.Add(currentWeek);
                currentWeek = new Semaine(currentWeek.DernierJour.AddDays(1));
            }

            return weeks;
        }

        #endregion
        #region Variables - Joursets statiques

        [Serializable]
        private sealed class CacheJour : System.Collections.Generic.Dictionary<string, StatsJours>
        {

        }

        /// <summary>
        /// Created lazily and never cleared, so the cache grows with each distinct week key
        /// requested.
        /// </summary>
        private static CacheJour _joursCache = null;

        private static CacheJour JourCache
        {
            get
            {
                if (_joursCache == null)
                {
                    _joursCache = new CacheJour();
                }

                return _joursCache;
            }
        }
        #endregion

        #region Méthodes statiques permettant de compter les jours ouvrables et ouvrés de la semaine

        private static readonly object _cacheLock = new object();

        [System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage]
        private static StatsJours GetStatsJour(Semaine w)
        {
            // The dictionary is read and written only while holding the lock, so no thread reads it
            // while another adds to it, and a failed count leaves nothing locked.
            lock (_cacheLock)
            {
                if (!JourCache.ContainsKey(w.SemaineUniqueID))
                {
                    JourCache.Add(w.SemaineUniqueID, CompteJoursOuvr(w));
                }

                return JourCache[w.SemaineUniqueID];
            }
        }

        /// <summary>
        /// Retourne les statistiques de jours ouvertés et de jours ouvrables pour la semaine spécifiée
        /// </summary>
        /// <param name="week">Semaine</param>
        private static StatsJours CompteJoursOuvr(Semaine week)
        {
            StatsJours joursOuvertsFermes = new StatsJours()
            {
                NbJoursOuvrables = 0,
                NbJoursOuvres = 0
            };

            for (DateTime dt = week.PremierJour; dt <= week.DernierJour; dt = dt.AddDays(1))
            {
                // Ouvrable depends only on the calendar, while ouvré also depends on the working
                // days.
                if (Jour.EstJourOuvrable(dt, week.TypeCalendrier))
                {
                    joursOuvertsFermes.NbJoursOuvrables += 1;
                }

                if (Jour.EstJourOuvre(dt, week.TypeCalendrier, week.JoursTravail))
                {
                    joursOuvertsFermes.NbJoursOuvres += 1;
                }
            }

            return joursOuvertsFermes;
        }

        /// <summary>
        /// These rules give ISO 8601 weeks: week 1 is the first week with at least four days in the
        /// new year.
        /// </summary>
        private const System.Globalization.CalendarWeekRule WEEK_RULE = System.Globalization.CalendarWeekRule.FirstFourDayWeek;
        private const DayOfWeek FIRST_DAY_OF_WEEK = DayOfWeek.Monday;

        private sealed class StatsJours
        {
            public Int32 NbJoursOuvrables
            {
                get;
                set;
            }

            public Int32 NbJoursOuvres
            {
                get;
                set;
            }
        }
        #endregion
    }
}
