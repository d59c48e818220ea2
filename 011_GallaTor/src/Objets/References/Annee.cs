using System;
using System.Globalization;
using System.Runtime.Serialization;
using GallaTor.Extensions;
using GallaTor.FastSerializer;
using GallaTor.Objets.Core;
using GallaTor.Objets.Exceptions;

namespace GallaTor.Objets.References
{
    /// <summary>
    ///   Représente et propose des informations sur une année.
    /// </summary>
    [Serializable]
    public sealed class Annee : SerializableObject, IComparable<Annee>, ICopyable<Annee>
    {
        /// <summary>
        /// Two-digit part of the year, zero-padded, e.g. "05" for 2005; derived in
        /// IntializeVariables.
        /// </summary>
        private string _notation2Chiffres;
        private DateTime _premierJour;
        private DateTime _dernierJour;
        private string _notation4Chiffres;
        private string _siecle;

        /// <summary>
        /// Easter Sunday for AnneeNumber; computed in IntializeVariables and not computed for
        /// the all-years value 9999.
        /// </summary>
        private DateTime _dtPaques;

        /// <summary>
        /// Year number that stands for "all years"; the properties below return placeholder values
        /// instead of real dates for it.
        /// </summary>
        private const int SPECIAL_ALL_ANNEES = 9999;

        #region Serialisation

        /// <summary>
        /// Initializes a new instance of the <see cref="Annee"/> class.
        /// </summary>
        /// <param name="info">The info.</param>
        /// <param name="context">The context.</param>
        private Annee(SerializationInfo info, StreamingContext context) : base(info, context) { }

        [System.Security.SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context) { base.GetObjectData(info, context); }

        /// <summary>
        /// Field order here must match InternalDeserializeOwnedData exactly, after the base data;
        /// reordering or inserting a field on one side only shifts every later read.
        /// </summary>
        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
            base.InternalSerializeOwnedData(writer, context);
            writer.WriteOptimized(this._notation2Chiffres);
            writer.WriteOptimized(this._premierJour);
            writer.WriteOptimized(this._dernierJour);
            writer.WriteOptimized(this._notation4Chiffres);
            writer.WriteOptimized(this._siecle);
            writer.WriteOptimized(this.AnneeNumber);
            writer.WriteOptimized(this._dtPaques);
            writer.WriteOptimized(this.NombreSemaines);
        }

        /// <summary>
        /// Reads in the same order InternalSerializeOwnedData writes; IntializeVariables is not
        /// run, so every derived field must come from the stream.
        /// </summary>
        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
            base.InternalDeserializeOwnedData(reader, context);
            this._notation2Chiffres = reader.ReadOptimizedString();
            this._premierJour = reader.ReadOptimizedDateTime();
            this._dernierJour = reader.ReadOptimizedDateTime();
            this._notation4Chiffres = reader.ReadOptimizedString();
            this._siecle = reader.ReadOptimizedString();
            this.AnneeNumber = reader.ReadOptimizedInt32();
            this._dtPaques = reader.ReadOptimizedDateTime();
            this.NombreSemaines = reader.ReadOptimizedInt32();
        }
        #endregion

        /// <summary>
        /// Typed wrapper over the base copy mechanism.
        /// </summary>
        public Annee Copy() => (Annee)CopyCore();

        /// <summary>
        ///   Retourne le numéro de l'année.
        /// </summary>
        public int AnneeNumber { get; private set; }

        #region Constructeurs

        /// <summary>
        ///   Initializes a new instance of the <see cref="Annee" /> class.
        /// </summary>
        /// <param name="dAnnee"> L'année concernée. </param>
        public Annee(DateTime dAnnee) : this(dAnnee.Year) { }

        /// <summary>
        ///   Initializes a new instance of the <see cref="Annee" /> class.
        /// </summary>
        /// <param name="sAnnee"> L'année concernée. </param>
        public Annee(string sAnnee)
        {
            // Null, empty and whitespace-only input are all rejected before trimming.
            if (string.IsNullOrWhiteSpace(sAnnee))
                throw new ArgumentNullException(nameof(sAnnee));

            sAnnee = sAnnee.Trim();

            // Only 2-digit or 4-digit forms are accepted after trimming, so "123" or "02024" fail
            // here.
            if (sAnnee.Length != 2 & sAnnee.Length != 4)
                throw new InvalidOperationException(CB_Objets_References.Annee_New_Length_InvalidOperationException);

            // A 2-digit year takes the current century: "26" read in 2025 becomes "2026". The
            // result depends on the clock, so the same input can give another year after a century
            // change.
            if (sAnnee.Length == 2)
            {
                string dAn = DateTime.Now.Year.ToNumberFixedString(4);
                sAnnee = dAn.Substring(0, dAn.Length - 2) + sAnnee;
            }

            // A 4-character value outside 100..9999 is not rejected in this constructor; only the
            // int constructor checks the range.
            if (!int.TryParse(sAnnee, out int iAnnee))
                throw new InvalidOperationException(CB_Objets_References.Annee_New_Parse_InvalidOperationException);

            IntializeVariables(iAnnee);
        }

        /// <summary>
        ///   Initializes a new instance of the <see cref="Annee" /> class.
        /// </summary>
        /// <param name="iAnnee"> L'année concernée. </param>
        public Annee(int iAnnee)
        {
            // Accepted range is 100..9999 inclusive; 9999 is the all-years value.
            if (iAnnee < 100 | iAnnee > SPECIAL_ALL_ANNEES)
                throw new InvalidOperationException(CB_Objets_References.Annee_New_Value_InvalidOperationException);
            IntializeVariables(iAnnee);
        }

        /// <summary>
        /// Derives all cached values from the year number; every constructor except deserialization
        /// goes through here.
        /// </summary>
        private void IntializeVariables(int iAnnee)
        {
            AnneeNumber = iAnnee;
            // For 2024: siecle = 20, an = 24, giving "20", "24" and "2024". Years 100..999 give a
            // three-digit siecle, so the 4-digit notation then has 5 characters.
            int siecle = (int)Math.Truncate(iAnnee / 100.0);
            _siecle = siecle.ToNumberFixedString(2);
            int an = iAnnee - (siecle * 100);
            _notation2Chiffres = an.ToNumberFixedString(2);

            _notation4Chiffres = _siecle + _notation2Chiffres;
            _premierJour = new DateTime(iAnnee, 1, 1);
            _dernierJour = new DateTime(iAnnee, 12, 31);

            // Easter is not computed for 9999, which leaves _dtPaques at DateTime's default.
            if (AnneeNumber != SPECIAL_ALL_ANNEES)
                DeterminePaques();

            // Runs after the leap-year and first-day values it relies on are available.
            NombreSemaines = DetermineNbSemaines();
        }

        /// <summary>
        /// Applies the ISO 8601 week-count rule: 53 weeks when 1 January is a Thursday, or a
        /// Wednesday in a leap year, otherwise 52. For example, 2015 starts on a Thursday (53),
        /// 2020 is a leap year starting on a Wednesday (53) and 2023 has 52.
        /// </summary>
        private int DetermineNbSemaines()
        {
            int nb = 52;

            //Une année aura 53 semaines, par exemple, si elle commence un Jeudi et qu'il y a 365 jours dans l'année.
            if (!EstBissextile & PremierJanvier.DayOfWeek == DayOfWeek.Thursday)
                nb = 53;

            //Une année aura 53 semaines, par exemple, si elle commence un Jeudi et qu'il y a 366 jours dans l'année.
            if(EstBissextile & PremierJanvier.DayOfWeek == DayOfWeek.Thursday)
                nb= 53;

            //Une année aura 53 semaines, par exemple, si elle commence un Mercredi et qu'il y a 366 jours dans l'année.
            if (EstBissextile & PremierJanvier.DayOfWeek == DayOfWeek.Wednesday)
                nb = 53;

            return nb;
        }

        #endregion

        #region ICompareable
        /// <summary>
        /// Orders by year number only; a null argument throws instead of sorting first.
        /// </summary>
        public int CompareTo(Annee other)
        {
            if (other == null)
                throw new ArgumentNullException(nameof(other));

            return this.AnneeNumber.CompareTo(other.AnneeNumber);
        }
        #endregion

        /// <summary>
        /// Equality is by year number only, consistent with GetHashCode and the == operator.
        /// </summary>
        public override bool Equals(object obj)
        {
            var comparand = obj as Annee;
            if (comparand == null)
                return false;
            return (comparand.AnneeNumber == this.AnneeNumber);
        }

        /// <summary>
        /// The year number is unique per year, so it serves directly as the hash.
        /// </summary>
        public override int GetHashCode() => this.AnneeNumber;

        /// <summary>
        /// Returns the raw 4-digit notation, so 9999 prints "9999" and not "TOUT".
        /// </summary>
        public override string ToString() => _notation4Chiffres;

        #region Proriétés

        /// <summary>
        ///   Donne la Notation de l'année sur 2 chiffres (05, 06, ...)
        /// </summary>
        public string Notation2Chiffres => (AnneeNumber == SPECIAL_ALL_ANNEES) ? "--" : _notation2Chiffres;

        /// <summary>
        ///   Donne la Notation de l'année sur 4 chiffres (2005, 2006, ...)
        /// </summary>
        public string Notation4Chiffres => (AnneeNumber == SPECIAL_ALL_ANNEES) ? "TOUT" : _notation4Chiffres;

        /// <summary>
        /// Retourne le siècle de l'année en cours sous la forme "20" ou "21".
        /// </summary>
        public string Siecle => (AnneeNumber == SPECIAL_ALL_ANNEES) ? "--" : _siecle;

        /// <summary>
        ///   Dates du premier et du dernier jour de l'année.
        /// </summary>
        public DateTime PremierJour => (AnneeNumber == SPECIAL_ALL_ANNEES) ? DateTime.MinValue : _premierJour;
        /// <summary>
        /// For the all-years value, the range spans every representable date.
        /// </summary>
        public DateTime DernierJour => (AnneeNumber == SPECIAL_ALL_ANNEES) ? DateTime.MaxValue : _dernierJour;

        /// <summary>
        ///   Retourne le nombre de jours dans l'année.
        /// </summary>
        public int NombreJours => !EstBissextile ? 365 : 366;

        /// <summary>
        /// Détermine si l'année est bissextile.
        /// </summary>
        /// <remarks>Retourne <c>False</c> pour une "SpecialAllAnnee".</remarks>
        public bool EstBissextile => (AnneeNumber != SPECIAL_ALL_ANNEES && DateTime.IsLeapYear(AnneeNumber));

        /// <summary>
        ///   Retourne la situation temporelle de l'année, c'est à dire si l'année se trouve dans le passé, le présent ou le futur.
        /// </summary>
        public SituationTemporelle Situation
        {
            // Depends on the local clock, so the result can change between calls around New Year.
            get
            {
                int anneCourante = DateTime.Now.Year;
                if (this.AnneeNumber < anneCourante) return SituationTemporelle.Passe;
                else if (this.AnneeNumber > anneCourante) return SituationTemporelle.Futur;
                else return SituationTemporelle.Present;
            }
        }

        /// <summary>
        ///   Retourne le nombre de semaines dans l'année.
        /// </summary>
        public int NombreSemaines { get; private set; }

        /// <summary>
        /// The holiday dates below return default(DateTime) for the all-years value. Easter-based
        /// dates are offsets from Easter Sunday: Good Friday -2, Easter Monday +1, Ascension +39,
        /// Pentecost +49, Whit Monday +50.
        /// </summary>
        public DateTime PremierJanvier => (AnneeNumber != SPECIAL_ALL_ANNEES) ? new DateTime(AnneeNumber, 1, 1) : new DateTime();
        public DateTime VendrediSaint => (AnneeNumber != SPECIAL_ALL_ANNEES) ? _dtPaques.AddDays(-2) : new DateTime();
        public DateTime Paques => (AnneeNumber != SPECIAL_ALL_ANNEES) ? _dtPaques : new DateTime();
        public DateTime LundiPaques => (AnneeNumber != SPECIAL_ALL_ANNEES) ? _dtPaques.AddDays(1) : new DateTime();
        public DateTime FeteTravail => (AnneeNumber != SPECIAL_ALL_ANNEES) ? new DateTime(AnneeNumber, 5, 1) : new DateTime();
        public DateTime Armistice1945 => (AnneeNumber != SPECIAL_ALL_ANNEES) ? new DateTime(AnneeNumber, 5, 8) : new DateTime();
        public DateTime Ascension => (AnneeNumber != SPECIAL_ALL_ANNEES) ? _dtPaques.AddDays(39) : new DateTime();
        public DateTime Pentecote => (AnneeNumber != SPECIAL_ALL_ANNEES) ? _dtPaques.AddDays(49) : new DateTime();
        public DateTime LudiPentecote => (AnneeNumber != SPECIAL_ALL_ANNEES) ? _dtPaques.AddDays(50) : new DateTime();
        public DateTime QuatorzeJuillet => (AnneeNumber != SPECIAL_ALL_ANNEES) ? new DateTime(AnneeNumber, 7, 14) : new DateTime();
        public DateTime Assomption => (AnneeNumber != SPECIAL_ALL_ANNEES) ? new DateTime(AnneeNumber, 8, 15) : new DateTime();
        public DateTime Toussaint => (AnneeNumber != SPECIAL_ALL_ANNEES) ? new DateTime(AnneeNumber, 11, 1) : new DateTime();
        public DateTime Armistice1918 => (AnneeNumber != SPECIAL_ALL_ANNEES) ? new DateTime(AnneeNumber, 11, 11) : new DateTime();
        public DateTime Noel => (AnneeNumber != SPECIAL_ALL_ANNEES) ? new DateTime(AnneeNumber, 12, 25) : new DateTime();
        public DateTime LendemainNoel => (AnneeNumber != SPECIAL_ALL_ANNEES) ? new DateTime(AnneeNumber, 12, 26) : new DateTime();

        #endregion

        #region Méthodes
        /// <summary>
        /// Retourne la date correspondant au jour et au mois passés en paramètre
        /// </summary>
        /// <param name="mois">Le numéro du mois (1 à 12).</param>
        /// <param name="jour">Le jour du mois (1 à 31).</param>
        /// <returns>Une nouvelle instance de DateTime initialisé à partir des entiers passés en paramètre.</returns>
        /// <exception cref="ArgumentOutOfRangeException">Levée par l'objet DateTime le cas échéant.</exception>
        public DateTime DonneJour(int mois, int jour)
        {
            // The day is checked only against 1..31; a day that does not exist in the month, such
            // as 30 February, makes the DateTime constructor throw ArgumentOutOfRangeException.
            if (mois < 1 | mois > 12)
                throw new ArgumentOutOfRangeException(CB_Objets_References.Annee_Month_ArgumentException);

            if (jour < 1 | jour > 31)
                throw new ArgumentOutOfRangeException(CB_Objets_References.Annee_Day_ArgumentException);

            // The year comes from the 4-digit notation set in IntializeVariables, not from AnneeNumber.
            int an = int.Parse(_notation4Chiffres, CultureInfo.InvariantCulture);
            return new DateTime(an, mois, jour);
        }

        /// <summary>
        /// Retourne la date du premier jour du mois passé en paramètre
        /// </summary>
        /// <param name="mois">Le numéro du mois (1 à 12).</param>
        /// <returns>Une nouvelle instance de DateTime initialisé à partir des entiers passés en paramètre.</returns>
        /// <exception cref="ArgumentOutOfRangeException">Levée par l'objet DateTime le cas échéant.</exception>
        public DateTime DonnePremierJourMois(int mois)
        {
            if (mois < 1 | mois > 12)
                throw new ArgumentOutOfRangeException(CB_Objets_References.Annee_Month_ArgumentException);

            // The year is read from the notation set in IntializeVariables.
            int an = int.Parse(_notation4Chiffres, CultureInfo.InvariantCulture);
            return new DateTime(an, mois, 1);
        }

        /// <summary>
        /// Retourne la date du dernier jour du mois passé en paramètre
        /// </summary>
        /// <param name="mois">Le numéro du mois (1 à 12).</param>
        /// <returns>Une nouvelle instance de DateTime initialisé à partir des entiers passés en paramètre.</returns>
        /// <exception cref="ArgumentOutOfRangeException">Levée par l'objet DateTime le cas échéant.</exception>
        public DateTime DonneDernierJourMois(int mois)
        {
            if (mois < 1 | mois > 12)
                throw new ArgumentOutOfRangeException(CB_Objets_References.Annee_Month_ArgumentException);

            // DaysInMonth accounts for leap years: February 2024 ends on the 29th.
            int an = int.Parse(_notation4Chiffres, CultureInfo.InvariantCulture);
            int jour = DateTime.DaysInMonth(an, mois);
            return new DateTime(an, mois, jour);
        }

        /// <summary>
        ///   Donne la date du premier jour d'une période.
        /// </summary>
        /// <param name="periode">La période de dépouillement concernée.</param>
        /// <exception cref="ArgumentException">Le paramètre 'periode' est null, empty ou whitespace.</exception>
        /// <exception cref="ArgumentException">Le paramètre 'periode' fourni n'est pas supporté par cette méthode.</exception>
        /// <exception cref="ArgumentOutOfRangeException">Levée par l'objet DateTime le cas échéant.</exception>
        public DateTime DonnePremierJourPeriode(string periode)
        {
            // The start month of the period is used, e.g. "T2" gives April, so the result is 1
            // April.
            int mois = DonneMoisPeriode(periode, true);
            if (mois == -1)
                throw new ArgumentException(CB_Objets_References.Annee_DonneJourPeriode_ArgumentException.ToFormatInvariant(periode));

            return DonnePremierJourMois(mois);
        }

        /// <summary>
        ///   Donne la date du dernier jour d'une période.
        /// </summary>
        /// <param name="periode">La période de dépouillement concernée.</param>
        /// <exception cref="ArgumentException">Le paramètre 'periode' est null, empty ou whitespace.</exception>
        /// <exception cref="ArgumentException">Le paramètre 'periode' fourni n'est pas supporté par cette méthode.</exception>
        /// <exception cref="ArgumentOutOfRangeException">Levée par l'objet DateTime le cas échéant.</exception>
        public DateTime DonneDernierJourPeriode(string periode)
        {
            // The end month of the period is used, e.g. "T2" gives June, so the result is 30 June.
            int mois = DonneMoisPeriode(periode, false);
            if (mois == -1)
                throw new ArgumentException(CB_Objets_References.Annee_DonneJourPeriode_ArgumentException.ToFormatInvariant(periode));

            return DonneDernierJourMois(mois);
        }

        /// <summary>
        /// Maps a period code to its first or last month. "01".."12" are single months, B1..B6
        /// two-month periods, T1..T4 quarters and S1..S2 halves. Matching is exact and
        /// case-sensitive; unknown, null or blank codes return -1.
        /// </summary>
        private static int DonneMoisPeriode(string periode, bool bDebut)
        {
            if (string.IsNullOrWhiteSpace(periode))
                return -1;

            var notations = new System.Collections.Generic.Dictionary<string, Tuple<int, int>>
            {
                {"01", Tuple.Create(1, 1)},
                {"02", Tuple.Create(2, 2)},
                {"03", Tuple.Create(3, 3)},
                {"04", Tuple.Create(4, 4)},
                {"05", Tuple.Create(5, 5)},
                {"06", Tuple.Create(6, 6)},
                {"07", Tuple.Create(7, 7)},
                {"08", Tuple.Create(8, 8)},
                {"09", Tuple.Create(9, 9)},
                {"10", Tuple.Create(10, 10)},
                {"11", Tuple.Create(11, 11)},
                {"12", Tuple.Create(12, 12)},
                {"B1", Tuple.Create(1, 2)},
                {"B2", Tuple.Create(3, 4)},
                {"B3", Tuple.Create(5, 6)},
                {"B4", Tuple.Create(7, 8)},
                {"B5", Tuple.Create(9, 10)},
                {"B6", Tuple.Create(11, 12)},
                {"T1", Tuple.Create(1, 3)},
                {"T2", Tuple.Create(4, 6)},
                {"T3", Tuple.Create(7, 9)},
                {"T4", Tuple.Create(10, 12)},
                {"S1", Tuple.Create(1, 6)},
                {"S2", Tuple.Create(7, 12)}
            };

            if (notations.ContainsKey(periode))
            {
                Tuple<int, int> result = notations[periode];
                return (bDebut) ? result.Item1 : result.Item2;
            }

            return -1;
        }

        /// <summary>
        /// Anonymous Gregorian Easter algorithm. For 2024: A=10, B=20, C=24, H=4, L=5, M=0, and
        /// 4+5+114=123 gives month 3 and day 31, so 31 March 2024.
        /// </summary>
        private void DeterminePaques()
        {
            int A = AnneeNumber % 19;
            int B = (int)Math.Floor(AnneeNumber / 100.0);
            int C = AnneeNumber % 100;
            int D = (int)Math.Floor(B / 4.0);
            int E = B % 4;
            int F = (int)Math.Floor((B + 8) / 25.0);
            int G = (int)Math.Floor((B - F + 1) / 3.0);
            int H = ((19 * A) + B - D - G + 15) % 30;
            int I = (int)Math.Floor(C / 4.0);
            int K = C % 4;
            int L = (32 + 2 * E + 2 * I - H - K) % 7;
            int M = (int)Math.Floor((A + 11 * H + 22 * L) / 451.0);
            // The expression (H + L - 7M + 114) encodes both values: divided by 31 it gives the
            // month (3 or 4), and its remainder plus 1 gives the day.
            int Mois = (int)Math.Floor((H + L - 7 * M + 114) / 31.0);
            int Jour = ((H + L - 7 * M + 114) % 31) + 1;
            _dtPaques = new DateTime(AnneeNumber, Mois, Jour);
        }
        #endregion

        #region Méthodes statiques

        /// <summary>
        ///   Donne une année identifiée par le code spécial 9999 qui signifie "Toutes les années"
        /// </summary>
        public static Annee SpecialAllAnnee => new Annee(SPECIAL_ALL_ANNEES);

        /// <summary>
        ///   Retourne l'année en cours.
        /// </summary>
        public static Annee CurrentAnnee => new Annee(System.DateTime.Now);

        /// <summary>
        /// Additionne l'Année en paramètre à l'Instance courante.
        /// </summary>
        /// <param name="other">Une instance d'Annee.</param>
        public void Add(int other) => IntializeVariables(AnneeNumber + other);
        /// <summary>
        /// Additionne l'Année en paramètre à l'Instance courante.
        /// </summary>
        /// <param name="an">Une instance de Annee.</param>
        /// <param name="other">Un nombre entier représentant des années.</param>
        public static Annee operator +(Annee an, int number) => new Annee(an.AnneeNumber + number);

        /// <summary>
        /// Soustrait l'Année en paramètre à l'Instance courante.
        /// </summary>
        /// <param name="other">Une instance d'Annee.</param>
        public void Subtract(int other) => IntializeVariables(AnneeNumber - other);

        /// <summary>
        /// Soustrait l'Année en paramètre à l'Instance courante.
        /// </summary>
        /// <param name="an">Une instance de Annee.</param>
        /// <param name="other">Un nombre entier représentant des années.</param>
        public static Annee operator -(Annee an, int number) => new Annee(an.AnneeNumber - number);

        /// <summary>
        /// Surcharge de l'opérateur ==.
        /// </summary>
        /// <param name="an1">start point.</param>
        /// <param name="an2">second point.</param>
        /// <returns>true si X.Internal est égal à Y.Internal.</returns>
        public static bool operator ==(Annee an1, Annee an2)
        {
            // Two nulls are equal; one null and one instance are not.
            if ((an1 is null) & !(an2 is null)) return false;
            if ((an1 is null) & (an2 is null)) return true;
            if (!(an1 is null) & (an2 is null)) return false;

            return object.Equals(an1.AnneeNumber, an2.AnneeNumber);
        }

        /// <summary>
        /// Surcharge de l'opérateur !=.
        /// </summary>
        /// <param name="an1">start point.</param>
        /// <param name="an2">second point.</param>
        /// <returns>false si X.Internal est égal à Y.Internal.</returns>
        public static bool operator !=(Annee an1, Annee an2)
        {
            // Kept as the exact negation of ==, including the null cases.
            if (an1 is null) return !(an2 is null);
            if (an2 is null) return true;

            return !object.Equals(an1.AnneeNumber, an2.AnneeNumber);
        }

        /// <summary>
        /// Surcharge de l'opérateur &lt;.
        /// </summary>
        /// <param name="an1">start point.</param>
        /// <param name="an2">second point.</param>
        /// <returns>true si X.Internal est inférieur à Y.Internal.</returns>
        public static bool operator <(Annee an1, Annee an2)
        {
            // Any comparison involving null returns false, so for these operators !(a < b) does
            // not imply a >= b.
            if (an1 is null) return false;
            if (an2 is null) return false;
            return an1.AnneeNumber < an2.AnneeNumber;
        }

        /// <summary>
        /// Surcharge de l'opérateur &gt;.
        /// </summary>
        /// <param name="an1">start point.</param>
        /// <param name="an2">second point.</param>
        /// <returns>true si X.Internal est supérieur à Y.Internal.</returns>
        public static bool operator >(Annee an1, Annee an2)
        {
            if (an1 is null) return false;
            if (an2 is null) return false;
            return an1.AnneeNumber > an2.AnneeNumber;
        }

        /// <summary>
        /// Surcharge de l'opérateur &lt;=.
        /// </summary>
        /// <param name="an1">start point.</param>
        /// <param name="an2">second point.</param>
        /// <returns>true si X.Internal est inférieur ou égal à Y.Internal.</returns>
        public static bool operator <=(Annee an1, Annee an2)
        {
            if (an1 is null) return false;
            if (an2 is null) return false;
            return an1.AnneeNumber <= an2.AnneeNumber;
        }

        /// <summary>
        /// Surcharge de l'opérateur &gt;=.
        /// </summary>
        /// <param name="an1">start point.</param>
        /// <param name="an2">second point.</param>
        /// <returns>true si X.Internal est supérieur ou égal à Y.Internal.</returns>
        public static bool operator >=(Annee an1, Annee an2)
        {
            if (an1 is null) return false;
            if (an2 is null) return false;
            return an1.AnneeNumber >= an2.AnneeNumber;
        }

        /// <summary>
        /// Surcharge de l'opérateur ==.
        /// </summary>
        /// <param name="an">start point.</param>
        /// <param name="number">Un nombre entier à comparer à celui de Annee.</param>
        /// <returns>true si l'année de an est égale à la valeur de Number.</returns>
        public static bool operator ==(Annee an, int number) => object.Equals(an.AnneeNumber, number);

        /// <summary>
        /// Surcharge de l'opérateur !=.
        /// </summary>
        /// <param name="an">start point.</param>
        /// <param name="number">Un nombre entier à comparer à celui de Annee.</param>
        /// <returns>false si l'année de an est égale à la valeur de Number.</returns>
        public static bool operator !=(Annee an, int number) => !object.Equals(an.AnneeNumber, number);

        /// <summary>
        /// Surcharge de l'opérateur &lt;.
        /// </summary>
        /// <param name="an">start point.</param>
        /// <param name="number">Un nombre entier à comparer à celui de Annee.</param>
        /// <returns>true si l'année de an est inférieure à la valeur de Number.</returns>
        public static bool operator <(Annee an, int number) => an.AnneeNumber < number;

        /// <summary>
        /// Surcharge de l'opérateur &gt;.
        /// </summary>
        /// <param name="an">start point.</param>
        /// <param name="number">Un nombre entier à comparer à celui de Annee.</param>
        /// <returns>true si l'année de an est supèrieure à la valeur de Number.</returns>
        public static bool operator >(Annee an, int number) => an.AnneeNumber > number;

        /// <summary>
        /// Surcharge de l'opérateur &lt;=.
        /// </summary>
        /// <param name="an">start point.</param>
        /// <param name="number">Un nombre entier à comparer à celui de Annee.</param>
        /// <returns>true si l'année de an est inférieure ou égale à la valeur de Number.</returns>
        public static bool operator <=(Annee an, int number) => an.AnneeNumber <= number;

        /// <summary>
        /// Surcharge de l'opérateur &gt;=.
        /// </summary>
        /// <param name="an">start point.</param>
        /// <param name="number">Un nombre entier à comparer à celui de Annee.</param>
        /// <returns>true si l'année de an est supèrieure ou égale à la valeur de Number.</returns>
        public static bool operator >=(Annee an, int number) => an.AnneeNumber >= number;

        /// <summary>
        /// Retourne la collection des années à partir de l'année de départ.
        /// </summary>
        /// <param name="anneeDepart">Année de départ</param>
        /// <returns>La collection des années, l'année incluse.</returns>
        /// <exception cref="ArgumentOutOfRangeException">
        /// Levée quand l'année de départ fait partie de l'intervalle:
        /// CB_Objets_Strings.Annee_GetAnnees_YearBegin_ArgumentException
        /// </exception>
        public static AnneeCollection GetAnnees(int anneeDepart) => GetAnnees(anneeDepart, System.DateTime.Now.Year);

        /// <summary>
        /// Retourne la collection des années indiqués entre les années de départ et d'arrivée.
        /// </summary>
        /// <param name="fromYear">Année de départ</param>
        /// <param name="toYear">Année d'arrivée</param>
        /// <returns>La collection des années, les années de départ et d'arrivés incluses</returns>
        /// <exception cref="ArgumentOutOfRangeException">
        /// Levée quand l'année de départ fait partie de l'intervalle:
        /// CB_Objets_Strings.Annee_GetAnnees_YearBegin_ArgumentException
        /// ou quand l'année de fin fait partie de l'intervalle:
        /// CB_Objets_Strings.Annee_GetAnnees_YearEnd_ArgumentException
        /// </exception>
        /// <exception cref="ArgumentException">
        /// Levée quand l'année de fin est antérieure à l'année de départ:
        /// CB_Objets_Strings.Annee_GetAnnees_Years_ArgumentException
        /// </exception>
        public static AnneeCollection GetAnnees(int fromYear, int toYear)
        {
            // Both bounds must lie within 100..9999; the range is inclusive at both ends.
            if (fromYear < 100 | fromYear > SPECIAL_ALL_ANNEES)
                throw new ArgumentOutOfRangeException(CB_Objets_References.Annee_GetAnnees_YearBegin_ArgumentException);

            if (toYear < 100 | toYear > SPECIAL_ALL_ANNEES)
                throw new ArgumentOutOfRangeException(CB_Objets_References.Annee_GetAnnees_YearEnd_ArgumentException);

            // Equal bounds are allowed and give a single year.
            if (fromYear > toYear)
                throw new ArgumentException(CB_Objets_References.Annee_GetAnnees_Years_ArgumentException.ToFormatInvariant(fromYear, toYear));

            AnneeCollection years = AnneeCollection.NewInstance();

            // Each year is built through the int constructor, which computes its Easter and week
            // count.
            for (int i = fromYear, l = toYear; i <= l; i++)
                years.Add(new Annee(i));

            return years;
        }
        #endregion
    }
}
