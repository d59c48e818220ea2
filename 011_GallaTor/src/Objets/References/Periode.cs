using System;
using System.Collections.Concurrent;
using System.Diagnostics;using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Runtime.Serialization;using GallaTor.FastSerializer; using System.Security;
using GallaTor.Objets.Core;using GallaTor.Extensions;

namespace GallaTor.Objets.References
{
    /// <summary>
    /// Désigne une période délimitée par un jour de début et un jour de fin
    /// </summary>
    [Serializable]public class Periode
        : SerializableObject, IComparable<Periode>, ICopyable<Periode>
    {
        #region Private Fields (1) 

        /// <summary>
        /// Day counts are shared by every Periode in the process and keyed on PeriodeUniqueID. This
        /// cache is separate from the one in Mois.
        /// </summary>
        private   static  CacheJour       _joursCache;

        #endregion Private Fields 
        #region Protected Constructors (1) 

        /// <summary>
        /// Constructor used with Serialization class
        /// </summary>
        /// <param name="info"> </param>
        /// <param name="context"> </param>
        protected Periode(SerializationInfo info, StreamingContext context) : base(info, context) { }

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
            // The fields must be read back in this exact order. No year or month field exists
            // here, unlike Mois.
            base.InternalSerializeOwnedData(writer, context);
            
            writer.WriteOptimized((int)TypeCalendrier);
            writer.WriteObject(JoursTravail);
            writer.WriteOptimized(PremierJour);
            writer.WriteOptimized(DernierJour);
            writer.WriteOptimized(NombreJours);
            writer.WriteOptimized(NombreJoursOuvrables);
            writer.WriteOptimized(NombreJoursOuvres);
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
            
            TypeCalendrier = (TypeCalendrier)reader.ReadOptimizedInt32();
            JoursTravail = (WorkingDays)reader.ReadObject();
            PremierJour = reader.ReadOptimizedDateTime();
            DernierJour = reader.ReadOptimizedDateTime();
            NombreJours = reader.ReadOptimizedInt32();
            NombreJoursOuvrables = reader.ReadOptimizedInt32();
            NombreJoursOuvres = reader.ReadOptimizedInt32();
        }

        #endregion Public Methods 
        #region ICopyable<Periode> Members

        public Periode Copy() { return (Periode)CopyCore(); }

        #endregion ICopyable<Periode> Members
        #region Public Constructors (2) 

        /// <summary>
        /// Construit un période à partir des deux dates data.
        /// </summary>
        /// <param name="dtDebut"> From date. </param>
        /// <param name="dtFin"> To date. </param>
        public Periode(DateTime dtDebut, DateTime dtFin) : this(dtDebut, dtFin, TypeCalendrier.FranceAlsaceMoselle, WorkingDays.LundiVendredi) { }

        /// <summary>
        /// Construit un période à partir des deux dates data.
        /// </summary>
        /// <param name="dtDebut"> From date. </param>
        /// <param name="dtFin"> To date. </param>
        /// <param name="cal"> Le calendrier. </param>
        /// <param name="jourTravail"> Les jours travaillés. </param>
        public Periode(DateTime dtDebut, DateTime dtFin, TypeCalendrier cal, WorkingDays jourTravail) { InitializeVariables(dtDebut, dtFin, cal, jourTravail); }

        #endregion Public Constructors 
        #region Private Methods (1) 

        /// <summary>
        /// Initialises les variables.
        /// </summary>
        /// <param name="dtDebut"> From date. </param>
        /// <param name="dtFin"> To date. </param>
        /// <param name="cal"> Le calendrier. </param>
        /// <param name="jourTravail"> Les jours travaillés. </param>
        private void InitializeVariables(DateTime dtDebut, DateTime dtFin, TypeCalendrier cal, WorkingDays jourTravail)
        {
            if (dtDebut == DateTime.MinValue) { throw new ArgumentNullException("dtDebut"); }
            if (dtFin == DateTime.MinValue) { throw new ArgumentNullException("dtFin"); }
            // The end must be strictly after the start, so a one-day period cannot be built. The
            // minimum length is two days.
            if (dtFin <= dtDebut) { throw new ArgumentException(CB_Objets_References.Periode_InitializeVariables_ArgumentException.ToFormatInvariant(dtDebut.ToShortDateString(), dtFin.ToShortDateString())); }

            if (jourTravail == null) { throw new ArgumentNullException("jourTravail"); }
            if (cal == TypeCalendrier.None) { throw new ArgumentException(CB_Objets_References.Mois_InitializeVariables_Calendrier_ArgumentException.ToFormatInvariant(cal)); }

            TypeCalendrier = cal;
            JoursTravail = jourTravail;

            PremierJour = dtDebut;
            DernierJour = dtFin;
            // The count is inclusive of both ends. For example, 1 March to 3 March gives (2).Days
            // + 1 = 3. Any time-of-day part is truncated by .Days.
            NombreJours = (dtFin - dtDebut).Days + 1;

            // The dates, calendar and working days must be set before this call, because the cache
            // key and the counting both read them.
            var stats = GetStatsJour(this);
            if (stats != null) {
                NombreJoursOuvrables = stats.NbJoursOuvrables;
                NombreJoursOuvres = stats.NbJoursOuvres;
            }
        }

        #endregion Private Methods 
        #region ObjetMetier Members

        /// <summary>
        /// Comparison goes by the key string, which starts with the dates in yyyyMMdd form. Two
        /// periods on the same dates are then ordered by their calendar and working-day names.
        /// </summary>
        public int CompareTo(Periode other) {
            if (other == null) { throw new ArgumentNullException("other"); }
            return string.Compare(PeriodeUniqueID, other.PeriodeUniqueID, StringComparison.OrdinalIgnoreCase);
        }

        public override bool Equals(object obj) {
            var other = obj as Periode;
            if (other == null) { return false; }

            return PeriodeUniqueID == other.PeriodeUniqueID;
        }

        public override int GetHashCode() { return PeriodeUniqueID.GetHashCode(); }

        public override string ToString() { var cultFra = CultureInfo.GetCultureInfo("fr-FR"); return PremierJour.ToString("d", cultFra) + " au " + DernierJour.ToString("d", cultFra); }
        /// <summary>
        /// Only the date parts go into the key. Periods whose start times differ but fall on the
        /// same days share a key and therefore share cached counts.
        /// </summary>
        private string PeriodeUniqueID { get { return "{0}-{1}¤[{2}]¤[{3}]".ToFormatInvariant(PremierJour.ToString("yyyyMMdd"), DernierJour.ToString("yyyyMMdd"), TypeCalendrier, JoursTravail.ToString()); } }

        #endregion ObjetMetier Members
        #region Public Properties (7) 

        /// <summary>
        /// Gets the JT.
        /// </summary>
        /// <value> Le calendrier des jours du système. </value>
        public TypeCalendrier TypeCalendrier { get; private set; }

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

        #endregion Public Properties 
        #region Public Methods (2) 

        /// <summary>
        /// Contienses the specified dt.
        /// </summary>
        /// <param name="dt"> The dt. </param>
        /// <returns> </returns>
        public bool Contains(DateTime dt) { if (dt == default(DateTime)) { throw new ArgumentNullException("dt"); } return PremierJour <= dt & dt <= DernierJour; }

        /// <summary>
        /// Start and end are joined into one 16-digit number, such as 2024030120240331. This orders
        /// by start date, then by end date.
        /// </summary>
        private long ToSortableNumber() { return long.Parse(string.Format("{0:yyyyMMdd}{1:yyyyMMdd}", PremierJour, DernierJour)); }

        #endregion Public Methods 
        #region Operators (6) 

        public static bool operator ==(Periode pe1, Periode pe2)
        {
            // Null is only equal to null. Otherwise the comparison goes through Equals.
            if (ReferenceEquals(pe1, null) & !ReferenceEquals(pe2, null)) { return false; }
            if (ReferenceEquals(pe1, null) & ReferenceEquals(pe2, null)) { return true; }
            if (!ReferenceEquals(pe1, null) & ReferenceEquals(pe2, null)) { return false; }
            return object.Equals(pe1, pe2);
        }

        public static bool operator !=(Periode pe1, Periode pe2)
        {
            // A null on one side only gives true. Two nulls are equal.
            if (ReferenceEquals(pe1, null)) { return !ReferenceEquals(pe2, null); }
            if (pe2 == null) { return true; }
            return !object.Equals(pe1, pe2);
        }

        public static bool operator <(Periode pe1, Periode pe2) {
            // Every ordering operator returns false whenever either side is null.
            if (pe1 == null) { return false; }
            if (pe2 == null) { return false; }
            return pe1.ToSortableNumber() < pe2.ToSortableNumber();
        }

        public static bool operator >(Periode pe1, Periode pe2) {
            if (pe1 == null) { return false; }
            if (pe2 == null) { return false; }
            return pe1.ToSortableNumber() > pe2.ToSortableNumber();
        }

        public static bool operator <=(Periode pe1, Periode pe2) {
            if (pe1 == null) { return false; }
            if (pe2 == null) { return false; }
            return pe1.ToSortableNumber() <= pe2.ToSortableNumber();
        }

        public static bool operator >=(Periode pe1, Periode pe2) {
            if (pe1 == null) { return false; }
            if (pe2 == null) { return false; }
            return pe1.ToSortableNumber() >= pe2.ToSortableNumber();
        }

        #endregion Operators 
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
        #region Private Properties (1) 

        /// <summary>
        /// This creates the cache lazily. A race may create two dictionaries, and the later one
        /// replaces the earlier.
        /// </summary>
        private static CacheJour JourCache { get { if (_joursCache == null) { _joursCache = new CacheJour(); } return _joursCache; } }

        #endregion Private Properties 
        #region Private Static Methods (2) 

        /// <summary>
        /// The counting runs before AddOrUpdate, so a concurrent miss can compute twice. The first
        /// stored value is kept.
        /// </summary>
        private static StatsJours GetStatsJour(Periode p) {
            if (!JourCache.ContainsKey(p.PeriodeUniqueID)) {
                JourCache.AddOrUpdate(p.PeriodeUniqueID, CompteJoursOuvr(p), (key, oldValue) => oldValue);
            }
            return JourCache[p.PeriodeUniqueID];
        }

        private static StatsJours CompteJoursOuvr(Periode p) {
            var stats = new StatsJours {
                NbJoursOuvrables = 0,
                NbJoursOuvres = 0
            };

            for (var d = 1; d <= p.NombreJours; d++)
            {
                // Dates are taken as offsets from PremierJour, so they keep its time of day. Day 1
                // is PremierJour itself.
                var laDate = p.PremierJour.AddDays(d - 1);

                if (Jour.EstJourOuvrable(laDate, p.TypeCalendrier)) { stats.NbJoursOuvrables++; }
                if (Jour.EstJourOuvre(laDate, p.TypeCalendrier, p.JoursTravail)) { stats.NbJoursOuvres++; }
            }

            return stats;
        }

        #endregion Private Static Methods
    }
}
