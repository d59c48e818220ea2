using System;
using System.Collections.Concurrent;using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis; using System.Globalization;
using System.Runtime.Serialization; using System.Security;using GallaTor.FastSerializer;
using GallaTor.Objets.Core;using GallaTor.Extensions;

namespace GallaTor.Objets.References
{
    /// <summary>
    /// Désigne un mois défini par une année et un numéro
    /// </summary>
    [Serializable]public class Mois
        : SerializableObject, IComparable<Mois>, ICopyable<Mois>
    {
        #region Private Fields (1) 

        /// <summary>
        /// Day counts are shared by every Mois in the process and keyed on MoisUniqueID, so two
        /// months with the same year, month, calendar and working days compute their counts only
        /// once.
        /// </summary>
        private   static  CacheJour       _joursCache;

        #endregion Private Fields 
        #region Protected Constructors (1) 

        /// <summary>
        /// Constructor used with Serialization class
        /// </summary>
        /// <param name="info"> </param>
        /// <param name="context"> </param>
        protected Mois(SerializationInfo info, StreamingContext context) : base(info, context) { }

        #endregion Protected Constructors 
        #region Public Methods (3) 

        /// <summary>
        /// Sets the System.Runtime.Serialization.SerializationInfo
        /// with the object data.
        /// </summary>
        /// <param name="info">
        /// The System.Runtime.Serialization.SerializationInfo that holds the serialized
        /// object data.
        /// </param>
        /// <param name="context">
        /// The System.Runtime.Serialization.StreamingContext that contains contextual
        /// information about the source or destination.
        /// </param>
        [SecurityCritical]public override void GetObjectData(SerializationInfo info, StreamingContext context) { base.GetObjectData(info, context); }
 
        /// <summary>
        /// This method should do all the actual serialization of the underlying object.
        /// Sub-classes should implement this method and serialize all their member variables.
        /// </summary>
        /// <param name="writer"> The writer. </param>
        /// <param name="context"> The context. </param>
        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
            // The base class writes its own data first. The fields below must be read back in
            // exactly this order, so any field added here must also be added at the same position
            // in InternalDeserializeOwnedData.
            base.InternalSerializeOwnedData(writer, context);

            // The calendar is written as its int value, so renumbering TypeCalendrier members
            // would change the meaning of data that was already serialized.
            writer.WriteOptimized((int)TypeCalendrier);
            writer.WriteObject(JoursTravail);
            // NumeroMois is stored as its int value, 1 to 12.
            writer.WriteOptimized((int)NumeroMois);
            writer.WriteOptimized(PremierJour);
            writer.WriteOptimized(DernierJour);
            writer.WriteOptimized(NombreJours);
            writer.WriteOptimized(NombreJoursOuvrables);
            writer.WriteOptimized(NombreJoursOuvres);
            // AnneeInt is written last, after the derived counts, and the reader must read it last
            // as well.
            writer.WriteOptimized(AnneeInt);
        }
 
        /// <summary>
        /// This method should restore the state of the underlying object.
        /// It should restore all of the object's member variables.
        /// </summary>
        /// <param name="reader"> The reader. </param>
        /// <param name="context"> The context. </param>
        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
            base.InternalDeserializeOwnedData(reader, context);

            // The reads mirror the writes in InternalSerializeOwnedData one for one. The day
            // counts are restored as stored and are never recomputed or checked against the cache.
            TypeCalendrier = (TypeCalendrier)reader.ReadOptimizedInt32();
            JoursTravail = (WorkingDays)reader.ReadObject();
            NumeroMois = (NomMois)reader.ReadOptimizedInt32();
            PremierJour = reader.ReadOptimizedDateTime();
            DernierJour = reader.ReadOptimizedDateTime();
            NombreJours = reader.ReadOptimizedInt32();
            NombreJoursOuvrables = reader.ReadOptimizedInt32();
            NombreJoursOuvres = reader.ReadOptimizedInt32();
            AnneeInt = reader.ReadOptimizedInt32();
        }

        #endregion Public Methods 
        #region ICopyable<Mois> Members

        /// <summary>
        /// The copy comes from the base class CopyCore, which this class does not override.
        /// </summary>
        public Mois Copy() { return (Mois)CopyCore(); }

        #endregion ICopyable<Mois> Members
        #region Public Constructors (6) 

        /// <summary>
        /// Initializes a new instance of the <see cref="Mois"/> class.
        /// </summary>
        /// <param name="dAnnee"> L'année du mois. </param>
        public Mois(DateTime dAnnee) : this(dAnnee, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="Mois"/> class.
        /// </summary>
        /// <param name="dAnnee"> L'année du mois. </param>
        /// <param name="cal"> Le calendrier. </param>
        /// <param name="jourTravail"> Les jours travaillés. </param>
        public Mois(DateTime dAnnee, TypeCalendrier cal, WorkingDays jourTravail) { InitializeVariables(dAnnee.Year, dAnnee.Month, cal, jourTravail); }

        /// <summary>
        /// Initializes a new instance of the <see cref="Mois"/> class.
        /// </summary>
        /// <param name="sAnnee"> L'année au format Texte </param>
        /// <param name="sMois"> Le mois au format Texte </param>
        public Mois(string sAnnee, string sMois)
            : this(sAnnee, sMois, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="Mois"/> class.
        /// </summary>
        /// <param name="sAnnee"> L'année au format Texte </param>
        /// <param name="sMois"> Le mois au format Texte </param>
        /// <param name="cal"> Le calendrier. </param>
        /// <param name="jourTravail"> Les jours travaillés. </param>
        public Mois(string sAnnee, string sMois, TypeCalendrier cal, WorkingDays jourTravail)
        {
            // Whitespace-only text is rejected with the same exception as null.
            if (string.IsNullOrWhiteSpace(sAnnee)) { throw new ArgumentNullException("sAnnee"); }
            if (string.IsNullOrWhiteSpace(sMois)) { throw new ArgumentNullException("sMois"); }

            sAnnee = sAnnee.Trim();
            sMois = sMois.Trim();

            // Only two-digit or four-digit years are accepted after trimming. A single '&'
            // evaluates both comparisons, which is harmless here.
            if (sAnnee.Length != 2 & sAnnee.Length != 4) { throw new ArgumentException(CB_Objets_References.Mois_New_Year_ArgumentException); }
            // A two-digit year takes the century of the current clock year. For example, "24" read
            // during 2025 becomes "2024", and "99" becomes "2099", not "1999".
            if (sAnnee.Length == 2) { string sCurrYear = DateTime.Now.Year.ToNumberFixedString(4); sAnnee = sCurrYear.Substring(0, sCurrYear.Length - 2) + sAnnee; }

            // A month of one or two characters is accepted. A single digit is padded with a zero
            // before parsing, so "3" and "03" both give 3.
            if (sMois.Length > 2) { throw new ArgumentException(CB_Objets_References.Mois_New_Month_ArgumentException); }
            if (sMois.Length == 1) { sMois = "0" + sMois; }

            // Parsing uses the current culture. Its range checks are left to InitializeVariables.
            int iAnnee; if (!int.TryParse(sAnnee, out iAnnee)) { throw new ArgumentException(CB_Objets_References.Mois_New_Parse_ArgumentException); }
            int iMois; if (!int.TryParse(sMois, out iMois)) { throw new ArgumentException(CB_Objets_References.Mois_New_Parse_ArgumentException); }

            InitializeVariables(iAnnee, iMois, cal, jourTravail);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="Mois"/> class.
        /// </summary>
        /// <param name="iAnnee"> L'année du mois. </param>
        /// <param name="iMois"> Le numéro du mois. </param>
        public Mois(int iAnnee, int iMois) : this(iAnnee, iMois, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi) { }

        /// <summary>
        /// Initializes a new instance of the <see cref="Mois"/> class.
        /// </summary>
        /// <param name="iAnnee"> L'année du mois. </param>
        /// <param name="iMois"> Le numéro du mois. </param>
        /// <param name="cal"> Le calendrier. </param>
        /// <param name="jourTravail"> Les jours travaillés. </param>
        public Mois(int iAnnee, int iMois, TypeCalendrier cal, WorkingDays jourTravail) { InitializeVariables(iAnnee, iMois, cal, jourTravail); }

        #endregion Public Constructors 
        #region Private Methods (1) 

        /// <summary>
        /// Every constructor ends here. The year must be between 100 and 9999 and the month between
        /// 1 and 12, which guarantees that the DateTime values built below are valid.
        /// </summary>
        private void InitializeVariables(int iAnnee, int iMois, TypeCalendrier cal, WorkingDays jourTravail)
        {
            if (iAnnee < 100 | iAnnee > 9999) { throw new ArgumentException(CB_Objets_References.Mois_InitializeVariables_Year_ArgumentException); }
            if (iMois < 1 | iMois > 12) { throw new ArgumentException(CB_Objets_References.Mois_InitializeVariables_Month_ArgumentException); }

            if (jourTravail == null) { throw new ArgumentNullException("jourTravail"); }
            // TypeCalendrier.None is rejected because day counts cannot be computed without a
            // calendar.
            if (cal == TypeCalendrier.None) { throw new ArgumentException(CB_Objets_References.Mois_InitializeVariables_Calendrier_ArgumentException.ToFormatInvariant(cal)); }

            TypeCalendrier = cal;
            JoursTravail = jourTravail;

            AnneeInt = iAnnee;
            NumeroMois = (NomMois)iMois;
            // NombreJours accounts for leap years. For example, February 2024 gives 29, so
            // DernierJour becomes 2024-02-29.
            NombreJours = DateTime.DaysInMonth(iAnnee, iMois);
            PremierJour = new DateTime(iAnnee, iMois, 1);
            DernierJour = new DateTime(iAnnee, iMois, NombreJours);

            // All other fields must be set before this call, because MoisUniqueID and
            // CompteJoursOuvr read NotationISO, TypeCalendrier, JoursTravail and NombreJours from
            // this instance.
            var stats = GetStatsJour(this);
            if (stats != null) {
                NombreJoursOuvrables = stats.NbJoursOuvrables;
                NombreJoursOuvres = stats.NbJoursOuvres;
            }
        }

        #endregion Private Methods 
        #region ObjetMetier Members

        /// <summary>
        /// Ordering uses only NotationISO, such as "2024-03". Months with the same year and month
        /// but different calendars therefore compare as 0, even though Equals treats them as
        /// different.
        /// </summary>
        public int CompareTo(Mois other) {
            if (other == null) { throw new ArgumentNullException("other"); }
            return string.Compare(NotationISO, other.NotationISO, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Two months are equal only when year, month, calendar and working days all match, as
        /// captured by MoisUniqueID.
        /// </summary>
        public override bool Equals(object obj) {
            var other = obj as Mois;
            if (other == null) { return false; }

            return MoisUniqueID == other.MoisUniqueID;
        }

        /// <summary>
        /// The hash uses the same four components as MoisUniqueID, so it stays consistent with
        /// Equals as long as JoursTravail hashes consistently with its ToString.
        /// </summary>
        public override int GetHashCode() { return TypeCalendrier.GetHashCode() ^ JoursTravail.GetHashCode() ^ AnneeInt.GetHashCode() ^ NumeroMois.GetHashCode(); }

        public override string ToString() { return GetLibelle(FormatMois.ParDefaut); }
        /// <summary>
        /// This key is used both for equality and for the shared cache. Changing its format affects
        /// both. The '¤' separators keep the components apart.
        /// </summary>
        private string MoisUniqueID { get { return "{0}¤[{1}]¤[{2}]".ToFormatInvariant(NotationISO, TypeCalendrier, JoursTravail.ToString()); } }

        #endregion ObjetMetier Members
        #region Public Properties (11) 

        /// <summary>
        /// Gets the calendrier utilisé.
        /// </summary>
        /// <value> Le calendrier. </value>
        public TypeCalendrier TypeCalendrier { get; private set; }

        /// <summary>
        /// Gets the annee.
        /// </summary>
        /// <value> L'année. </value>
        public Annee Annee { get { return new Annee(AnneeInt); } }

        /// <summary>
        /// Gets the mois.
        /// </summary>
        /// <value> Le mois. </value>
        public NomMois NumeroMois { get; private set; }

        /// <summary>
        /// Gets the notation ISO.
        /// </summary>
        /// <value> The notation ISO. </value>
        public string NotationISO { get { return "{0:D4}-{1:D2}".ToFormatInvariant(AnneeInt, (int)NumeroMois); } }

        /// <summary>
        /// Gets the premier jour.
        /// </summary>
        /// <value> Le premier jour. </value>
        public DateTime PremierJour { get; private set; }

        /// <summary>
        /// Gets the dernier jour.
        /// </summary>
        /// <value> Le dernier jour. </value>
        public DateTime DernierJour { get; private set; }

        /// <summary>
        /// Gets the nombre jours.
        /// </summary>
        /// <value> The nombre jours. </value>
        public int NombreJours { get; private set; }

        public int NombreJoursOuvrables { get; private set; }

        public int NombreJoursOuvres { get; private set; }

        private WorkingDays JoursTravail { get; set; }

        /// <summary>
        /// The current month is built with the default calendar and working days. A month made with
        /// a different calendar is still placed by year and month alone.
        /// </summary>
        public SituationTemporelle Situation {
            get {
                var maintenant = CurrentMois;
                // The < and <= operators compare only year and month, so the month is placed
                // whatever its calendar.
                if (this < maintenant) { return SituationTemporelle.Passe; }
                if (this <= maintenant) { return SituationTemporelle.Present; }
                return SituationTemporelle.Futur;
            }
        }

        #endregion Public Properties 
        #region Public Methods (4) 

        /// <summary>
        /// Labels are always formatted in fr-FR whatever the thread culture. For example, March
        /// 2024 in MoisLongAnneeLong gives "mars 2024".
        /// </summary>
        public string GetLibelle(FormatMois format) {
            var cultFra = CultureInfo.GetCultureInfo("fr-FR");

            string libelle;
            switch (format) {
                case FormatMois.ParDefaut:
                    libelle = PremierJour.ToString("yyyy-MM", cultFra);
                    break;
                case FormatMois.MoisAbregeAnneeCourt:
                    libelle = PremierJour.ToString("MMM yy", cultFra);
                    break;
                case FormatMois.MoisAbregeAnneeLong:
                    libelle = PremierJour.ToString("MMM yyyy", cultFra);
                    break;
                case FormatMois.MoisLongAnneeCourt:
                    libelle = PremierJour.ToString("MMMM yy", cultFra);
                    break;
                case FormatMois.MoisLongAnneeLong:
                    libelle = PremierJour.ToString("MMMM yyyy", cultFra);
                    break;
                default:
                    throw new ArgumentOutOfRangeException("format");
            }

            return libelle;
        }

        /// <summary>
        /// Donnes le jour.
        /// </summary>
        /// <param name="jour"> The jour. </param>
        /// <returns> </returns>
        public DateTime DonneJour(int jour) { if (jour < 1 | jour > NombreJours) { throw new ArgumentException(CB_Objets_References.Mois_DonneJour_ArgumentException.ToFormatInvariant(NombreJours)); } return new DateTime(AnneeInt, (int)NumeroMois, jour); }

        /// <summary>
        /// Contienses the specified dt.
        /// </summary>
        /// <param name="dt"> The dt. </param>
        /// <returns> </returns>
        public bool Contains(DateTime dt) { if (dt == default(DateTime)) { throw new ArgumentNullException("dt"); } return PremierJour <= dt & dt.Date <= DernierJour; }

        /// <summary>
        /// This gives a number like 202403 for March 2024, which is ordered by year then month. It
        /// ignores calendar and working days.
        /// </summary>
        private int ToSortableNumber() { return Annee.AnneeNumber * 100 + (int)NumeroMois; }

        #endregion Public Methods 
        #region Operators (6) 

        /// <summary>
        /// Null is only equal to null. Otherwise the comparison goes through Equals.
        /// </summary>
        public static bool operator ==(Mois mo1, Mois mo2)
        {
            if (ReferenceEquals(mo1, null) & !ReferenceEquals(mo2, null)) { return false; }
            if (ReferenceEquals(mo1, null) & ReferenceEquals(mo2, null)) { return true; }
            if (!ReferenceEquals(mo1, null) & ReferenceEquals(mo2, null)) { return false; }
            return object.Equals(mo1, mo2);
        }

        public static bool operator !=(Mois mo1, Mois mo2)
        {
            // The null checks use the reference only and do not recurse. A null on exactly one
            // side gives true, and two nulls give false.
            if (ReferenceEquals(mo1, null)) { return !ReferenceEquals(mo2, null); }
            if (ReferenceEquals(mo2, null)) { return true; }
            return !object.Equals(mo1, mo2);
        }

        public static bool operator <(Mois mo1, Mois mo2) {
            // Every ordering operator returns false whenever either side is null.
            if (mo1 == null) { return false; }
            if (mo2 == null) { return false; }
            return mo1.ToSortableNumber() < mo2.ToSortableNumber();
        }

        public static bool operator >(Mois mo1, Mois mo2) {
            if (mo1 == null) { return false; }
            if (mo2 == null) { return false; }
            return mo1.ToSortableNumber() > mo2.ToSortableNumber();
        }

        public static bool operator <=(Mois mo1, Mois mo2) {
            if (mo1 == null) { return false; }
            if (mo2 == null) { return false; }
            return mo1.ToSortableNumber() <= mo2.ToSortableNumber();
        }

        public static bool operator >=(Mois mo1, Mois mo2) {
            if (mo1 == null) { return false; }
            if (mo2 == null) { return false; }
            return mo1.ToSortableNumber() >= mo2.ToSortableNumber();
        }

        #endregion Operators 
        #region Public Static Properties (1) 

        /// <summary>
        /// Gets the current mois.
        /// </summary>
        /// <value> Le mois actuel. </value>
        public static Mois CurrentMois { get { return new Mois(DateTime.Now); } }

        #endregion Public Static Properties 
        #region Public Static Methods (7) 

        /// <summary>
        /// Gets all month of year.
        /// </summary>
        /// <param name="an"> The ahn. </param>
        /// <returns> </returns>
        public static MoisCollection GetAllMonthOfYear(Annee an) { if (an == null) { throw new ArgumentNullException("an"); } return GetMonth(an.PremierJour, an.DernierJour); }

        /// <summary>
        /// Gets the mois.
        /// </summary>
        /// <param name="fromAnnee"> From annee. </param>
        /// <returns> </returns>
        public static MoisCollection GetMonth(Annee fromAnnee) { if (fromAnnee == null) { throw new ArgumentNullException("fromAnnee"); } return GetMonth(fromAnnee.PremierJour, DateTime.Now); }

        /// <summary>
        /// Gets the mois.
        /// </summary>
        /// <param name="fromAnnee"> From annee. </param>
        /// <param name="toAnnee"> To annee. </param>
        /// <returns> </returns>
        public static MoisCollection GetMonth(Annee fromAnnee, Annee toAnnee) { if (fromAnnee == null) { throw new ArgumentNullException("fromAnnee"); } if (toAnnee == null) { throw new ArgumentNullException("toAnnee"); } return GetMonth(fromAnnee.PremierJour, toAnnee.DernierJour); }

        /// <summary>
        /// Gets the mois.
        /// </summary>
        /// <param name="fromMois"> From mois. </param>
        /// <returns> </returns>
        public static MoisCollection GetMonth(Mois fromMois) { if (fromMois == null) { throw new ArgumentNullException("fromMois"); } return GetMonth(fromMois.PremierJour, DateTime.Now); }

        /// <summary>
        /// Gets the mois.
        /// </summary>
        /// <param name="fromMois"> From mois. </param>
        /// <param name="toMois"> To mois. </param>
        /// <returns> </returns>
        public static MoisCollection GetMonth(Mois fromMois, Mois toMois) { if (fromMois == null) { throw new ArgumentNullException("fromMois"); } if (toMois == null) { throw new ArgumentNullException("toMois"); } return GetMonth(fromMois.PremierJour, toMois.DernierJour); }

        /// <summary>
        /// Gets the mois.
        /// </summary>
        /// <param name="fromDate"> From date. </param>
        /// <returns> </returns>
        public static MoisCollection GetMonth(DateTime fromDate) { if (fromDate == default(DateTime)) { throw new ArgumentNullException("fromDate"); } return GetMonth(fromDate, DateTime.Now); }

        /// <summary>
        /// Récupères tous les mois compris entre les deux dates données (inclus).
        /// </summary>
        /// <param name="fromDate"> From date. </param>
        /// <param name="toDate"> To date. </param>
        /// <returns> </returns>
        public static MoisCollection GetMonth(DateTime fromDate, DateTime toDate)
        {
            // The default DateTime stands for a missing date. Years below 100 are refused because
            // Mois rejects them. An inverted range throws instead of returning an empty
            // collection.
            if (fromDate == default(DateTime)) { throw new ArgumentNullException("fromDate"); }
            if (toDate == default(DateTime)) { throw new ArgumentNullException("toDate"); }
            if (fromDate.Year < 100) { throw new ArgumentException(CB_Objets_References.Mois_GetMonth_YearBegin_ArgumentException); }
            if (toDate.Year < 100) { throw new ArgumentException(CB_Objets_References.Mois_GetMonth_YearEnd_ArgumentException); }
            if (fromDate > toDate) { throw new ArgumentException(CB_Objets_References.Mois_GetMonth_ArgumentException.ToFormatInvariant(fromDate.ToShortDateString(), toDate.ToShortDateString())); }

            var laCollection = MoisCollection.NewInstance();
            // Only the year and month of each bound matter. Days within the first and last months
            // are ignored, so both end months are included.
            var moisEncours = new Mois(fromDate);
            var moisFin = new Mois(toDate);
            var num = (int)moisEncours.NumeroMois;
            var annee = moisEncours.Annee.AnneeNumber;
            // The outer loop walks the years. The first year starts at the starting month, and
            // every later year starts again at 1.
            for (var a = annee; a <= moisFin.Annee.AnneeNumber; a++) {
                for (var m = num; m <= 12; m++) {
                    // The months listed always use the default calendar and working days, whatever
                    // the inputs were built with.
                    laCollection.Add(new Mois(a, m));
                    // The break leaves only the inner loop. Because it fires only in the final
                    // year, the outer loop ends right after it. For example, 2023-11 to 2024-02
                    // gives four months.
                    if (a == moisFin.Annee.AnneeNumber && m == (int)moisFin.NumeroMois) { break; }
                }
                num = 1;
            }
            return laCollection;
        }

        #endregion Public Static Methods 
        #region Nested Classes (2) 

        [Serializable]private sealed class CacheJour : ConcurrentDictionary<string, StatsJours> {}

        private sealed class StatsJours
        {
            #region Public Properties (2) 

            public int NbJoursOuvrables { get; set; }

            public int NbJoursOuvres { get; set; }

            #endregion Public Properties 
        }

        #endregion Nested Classes 
        #region Private Properties (2) 

        /// <summary>
        /// This creates the cache lazily. Two threads may each create one, and the later assignment
        /// replaces the earlier one. The only effect is that counts get recomputed.
        /// </summary>
        private static CacheJour JourCache { get { if (_joursCache == null) { _joursCache = new CacheJour(); } return _joursCache; } }

        private int AnneeInt { get; set; }

        #endregion Private Properties 
        #region Private Static Methods (2) 

        /// <summary>
        /// CompteJoursOuvr runs before AddOrUpdate, so a race can count the same month twice. The
        /// update delegate keeps whichever value was stored first.
        /// </summary>
        private static StatsJours GetStatsJour(Mois m) {
            if (!JourCache.ContainsKey(m.MoisUniqueID)) {
                JourCache.AddOrUpdate(m.MoisUniqueID, CompteJoursOuvr(m), (key, oldValue) => oldValue);
            }
            return JourCache[m.MoisUniqueID];
        }

        private static StatsJours CompteJoursOuvr(Mois m) {
            var stats = new StatsJours {
                NbJoursOuvrables = 0,
                NbJoursOuvres = 0
            };

            // This counts every day of the month, with no limit on the year beyond the constructor
            // checks.
            for (var d = 1; d <= m.NombreJours; d++)
            {
                var laDate = new DateTime(m.Annee.AnneeNumber, (int)m.NumeroMois, d);

                // Ouvrables depend only on the calendar. Ouvrés also depend on the working days,
                // so the two counts are kept separately.
                if (Jour.EstJourOuvrable(laDate, m.TypeCalendrier)) { stats.NbJoursOuvrables++; }
                if (Jour.EstJourOuvre(laDate, m.TypeCalendrier, m.JoursTravail)) { stats.NbJoursOuvres++; }
            }

            return stats;
        }

        #endregion Private Static Methods
    }

    /// <summary>
    /// Collection des mois.
    /// </summary>
    [Serializable]
    public sealed class MoisCollection : BaseGenericCollection<Mois>
    {
        #region Private Constructors (2) 

        /// <summary>
        /// Constructor used with Serialization class
        /// </summary>
        /// <param name="info"> </param>
        /// <param name="context"> </param>
        private MoisCollection(SerializationInfo info, StreamingContext context) : base(info, context) { }
 
        /// <summary>
        /// Sets the System.Runtime.Serialization.SerializationInfo
        /// with the object data.
        /// </summary>
        /// <param name="info">
        /// The System.Runtime.Serialization.SerializationInfo that holds the serialized
        /// object data.
        /// </param>
        /// <param name="context">
        /// The System.Runtime.Serialization.StreamingContext that contains contextual
        /// information about the source or destination.
        /// </param>
        [SecurityCritical]public override void GetObjectData(SerializationInfo info, StreamingContext context) { base.GetObjectData(info, context); }
 
        private MoisCollection() { }

        #endregion Private Constructors 
        #region Public Static Methods (2) 

        public static MoisCollection NewInstance() { return new MoisCollection(); }

        public static MoisCollection NewInstance(IEnumerable<Mois> queryResult) {
            var newCol = new MoisCollection();
            newCol.InitializeCollection(queryResult);
            return newCol;
        }

        #endregion Public Static Methods 
    }
}
