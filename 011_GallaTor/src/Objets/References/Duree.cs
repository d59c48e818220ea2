/*
 * Stores a signed duration as a single count of seconds and derives the day, hour, minute and
 * second components from it. Every change to the total goes through MajComposantesFromSeconds so
 * the components stay in step with it; the components are always kept non-negative, and the sign
 * lives only in the total. Value, ToString and GetLibelle read those components, while the
 * comparison operators read the total directly. Instances are mutable: Add, Subtract and the + and
 * - operators change the object they are called on.
 */
using System;
using System.Globalization;
using System.Runtime.Serialization;
using System.Security;
using GallaTor.Extensions;
using GallaTor.FastSerializer;
using GallaTor.Objets.Core;
using GallaTor.Objets.References;

namespace GallaTor.Objets.References {
    [Serializable()]
    public class Duree : SerializableObject, ICopyable<Duree> {
        protected Duree(SerializationInfo info, StreamingContext context)
            : base(info, context) {
        }

        [SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context) {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// The total and the four components are written in a fixed order that
        /// InternalDeserializeOwnedData reads back in the same order, so the two methods must be
        /// changed together.
        /// </summary>
        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context) {
            base.InternalSerializeOwnedData(writer, context);
            writer.WriteOptimized((System.Int64)this.DureeTotaleSecondes);
            writer.WriteOptimized((System.Int32)this.Jours);
            writer.WriteOptimized((System.Int32)this.Heures);
            writer.WriteOptimized((System.Int32)this.Minutes);
            writer.WriteOptimized((System.Int32)this.Secondes);
        }

        /// <summary>
        /// Components are restored as stored rather than recomputed from the total.
        /// </summary>
        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context) {
            base.InternalDeserializeOwnedData(reader, context);
            this.DureeTotaleSecondes = reader.ReadOptimizedInt64();
            this.Jours = reader.ReadOptimizedInt32();
            this.Heures = reader.ReadOptimizedInt32();
            this.Minutes = reader.ReadOptimizedInt32();
            this.Secondes = reader.ReadOptimizedInt32();
        }

        /// <summary>
        /// Casts whatever the base CopyCore returns to Duree.
        /// </summary>
        public Duree Copy() {
            return (Duree)CopyCore();
        }

        /// <summary>
        /// Only whole seconds are kept, so milliseconds are dropped. A negative TimeSpan has
        /// all-negative parts, which gives a negative total.
        /// </summary>
        public Duree(System.TimeSpan tSpan)
            :this(tSpan.Days, tSpan.Hours, tSpan.Minutes, tSpan.Seconds){}


        /// <summary>
        /// Parts may be out of range or of mixed sign because only their sum in seconds is kept.
        /// For example, (0, 0, 90, 0) gives 5400 seconds, which is normalised to 1 hour 30 minutes.
        /// </summary>
        public Duree(int jours, int heures, int minutes, int secondes) {
            long jourSeconde = jours * 24 * 60 * 60;
            long heuresSeconde = heures * 60 * 60;
            long minutesSeconde = minutes * 60;
            DureeTotaleSecondes = jourSeconde + heuresSeconde + minutesSeconde + secondes;

            MajComposantesFromSeconds();
        }

        /// <summary>
        /// Uses the TimeSpan formatting, so 1 day 2 h 3 min 4 s prints as 1.02:03:04.
        /// </summary>
        public override string ToString() {
            return Value.ToString();
        }

        public long DureeTotaleSecondes { get; private set; }

        public bool EstDureeNegative {
            get { return DureeTotaleSecondes < 0; }
        }

        /// <summary>
        /// Components are unsigned, so a negative duration is rebuilt by negating each one. For
        /// example, -90061 seconds gives -1.01:01:01.
        /// </summary>
        public System.TimeSpan Value {
            get {
                if (EstDureeNegative)
                    return new System.TimeSpan(Jours * -1, Heures * -1, Minutes * -1, Secondes * -1);
                return new System.TimeSpan(Jours, Heures, Minutes, Secondes);
            }
        }

        public int Jours { get; private set; }

        public int Heures { get; private set; }

        public int Minutes { get; private set; }

        public int Secondes { get; private set; }

        /// <summary>
        /// Splits the absolute total by successive division and remainder. For example, 90061 gives
        /// 1 day, leaving 3661; then 1 hour, leaving 61; then 1 minute and 1 second.
        /// </summary>
        private void MajComposantesFromSeconds() {
            long dureeSecondesTotale = Math.Abs(DureeTotaleSecondes);
            Jours = (int)Math.Floor(dureeSecondesTotale / (double)(24 * 60 * 60));
            dureeSecondesTotale = dureeSecondesTotale - Jours * 24 * 60 * 60;
            Heures = (int)Math.Floor(dureeSecondesTotale / (double)(60 * 60));
            dureeSecondesTotale = dureeSecondesTotale - Heures * 60 * 60;
            Minutes = (int)Math.Floor(dureeSecondesTotale / (double)60);
            dureeSecondesTotale = dureeSecondesTotale - Minutes * 60;
            Secondes = (int)dureeSecondesTotale;
        }

        /// <summary>
        /// Hour and minute totals fold in the larger units, and each value is padded with a leading
        /// zero only when it is below 10. For 1 day 2:03:04, HeureMinuteSeconde gives 26:03:04,
        /// MinuteSeconde gives 1563:04, and JourHeureMinuteSeconde gives "1 jours 02:03:04". A
        /// minus sign is prefixed when the total is negative.
        /// </summary>
        protected string GetLibelle(FormatDuree format) {
            long heureGlobale = Jours * 24 + Heures;
            string hGlobalStr = heureGlobale.ToString(CultureInfo.InvariantCulture);
            if (heureGlobale < 10)
                hGlobalStr = "0{0}".ToFormatInvariant (heureGlobale);

            long minuteGlobale = heureGlobale * 60 + Minutes;
            string mGlobalStr = minuteGlobale.ToString(CultureInfo.InvariantCulture);
            if (minuteGlobale < 10)
                mGlobalStr = "0{0}".ToFormatInvariant(minuteGlobale);

            string hStr = Heures.ToString(CultureInfo.InvariantCulture);
            if (Heures < 10)
                hStr = "0{0}".ToFormatInvariant(Heures);

            string mStr = Minutes.ToString(CultureInfo.InvariantCulture);
            if (Minutes < 10)
                mStr = "0{0}".ToFormatInvariant(Minutes);

            string sStr = Secondes.ToString(CultureInfo.InvariantCulture);
            if (Secondes < 10)
                sStr = "0{0}".ToFormatInvariant(Secondes);

            if (format == FormatDuree.MinuteSeconde) {
                if (!EstDureeNegative) return "{0}:{1}".ToFormatInvariant(mGlobalStr, sStr);
                return "-{0}:{1}".ToFormatInvariant(mGlobalStr, sStr);
            }
            if (format == FormatDuree.HeureMinuteSeconde) {
                if (!EstDureeNegative) return "{0}:{1}:{2}".ToFormatInvariant(hGlobalStr, mStr, sStr);
                return "-{0}:{1}:{2}".ToFormatInvariant(hGlobalStr, mStr, sStr);
            }
            if (format == FormatDuree.JourHeureMinuteSeconde) {
                if (!EstDureeNegative)
                    return "{0} jours {1}:{2}:{3}".ToFormatInvariant(Jours, hStr, mStr, sStr);
                return "-{0} jours {1}:{2}:{3}".ToFormatInvariant(Jours, hStr, mStr, sStr);
            }
            if (format == FormatDuree.HeureMinute) {
                if (!EstDureeNegative) return "{0}:{1}".ToFormatInvariant(hGlobalStr, mStr);
                return "-{0}:{1}".ToFormatInvariant(hGlobalStr, mStr);
            }
            if (format == FormatDuree.JourHeureMinute) {
                if (!EstDureeNegative) return "{0} jours {1}:{2}".ToFormatInvariant(Jours, hStr, mStr);
                return "-{0} jours {1}:{2}".ToFormatInvariant(Jours, hStr, mStr);
            }
            // Any other FormatDuree value ends here, with the format inserted into the resource
            // message.
            throw new ArgumentException(CB_Objets_References.Duree_GetLibelle_ArgumentException.ToFormatInvariant( format));
        }

        public void Add(Duree duree) {
            if (duree == null) throw new ArgumentNullException("duree");

            DureeTotaleSecondes += duree.DureeTotaleSecondes;
            MajComposantesFromSeconds();
        }

        public void Subtract(Duree duree) {
            if (duree == null) throw new ArgumentNullException("duree");

            DureeTotaleSecondes -= duree.DureeTotaleSecondes;
            MajComposantesFromSeconds();
        }

        /// <summary>
        /// Returns dur1 itself after adding dur2 to it, so the left operand is changed in place.
        /// </summary>
        public static Duree operator +(Duree dur1, Duree dur2) {
            dur1.Add(dur2);
            return dur1;
        }

        /// <summary>
        /// Returns dur1 itself after subtracting dur2 from it, so the left operand is changed in
        /// place.
        /// </summary>
        public static Duree operator -(Duree dur1, Duree dur2) {
            dur1.Subtract(dur2);
            return dur1;
        }

        /// <summary>
        /// The casts to object keep these null checks from calling this operator again. Two nulls
        /// are equal, and one null is unequal. Otherwise equality compares Value, which amounts to
        /// comparing the total seconds.
        /// </summary>
        public static bool operator ==(Duree dur1, Duree dur2) {
            if ((object)dur1 == null && (object)dur2 != null) return false;
            if ((object)dur1 == null && (object)dur2 == null) return true;
            if ((object)dur1 != null && (object)dur2 == null) return false;
            return dur1.Value.Equals(dur2.Value);
        }

        public static bool operator !=(Duree dur1, Duree dur2) {
            return !(dur1 == dur2);
        }

        /// <summary>
        /// The as cast makes a non-Duree argument return false.
        /// </summary>
        public override bool Equals(object obj) {
            Duree other = obj as Duree;
            if (other == null) return false;
            return this == other;
        }

        /// <summary>
        /// Equal durations have equal components, so they hash alike. The sign is not included.
        /// </summary>
        public override int GetHashCode() {
            return Jours ^ Heures ^ Minutes ^ Secondes;
        }

        /// <summary>
        /// Returns false if either side is null. The same holds for &gt;, &lt;= and &gt;=.
        /// </summary>
        public static bool operator <(Duree du1, Duree du2) {
            if (du1 == null) return false;
            if (du2 == null) return false;
            return du1.DureeTotaleSecondes < du2.DureeTotaleSecondes;
        }

        public static bool operator >(Duree du1, Duree du2) {
            if (du1 == null) return false;
            if (du2 == null) return false;
            return du1.DureeTotaleSecondes > du2.DureeTotaleSecondes;
        }

        public static bool operator <=(Duree du1, Duree du2) {
            if (du1 == null) return false;
            if (du2 == null) return false;
            return du1.DureeTotaleSecondes <= du2.DureeTotaleSecondes;
        }

        public static bool operator >=(Duree du1, Duree du2) {
            if (du1 == null) return false;
            if (du2 == null) return false;
            return du1.DureeTotaleSecondes >= du2.DureeTotaleSecondes;
        }
    }
}
