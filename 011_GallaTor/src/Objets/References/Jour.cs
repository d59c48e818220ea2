using GallaTor.Extensions;
using GallaTor.FastSerializer;
using GallaTor.Objets.Core;
using GallaTor.Objets.Resources;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Security.Permissions;

using System.Runtime.Serialization;

namespace GallaTor.Objets.References
{
    ///<summary>Représente un jour du calendrier.</summary>
    [Serializable()]
    public class Jour : SerializableObject, IComparable<Jour>, ICopyable<Jour>
    {

        #region SERIALIZATION

        /// <summary>
        /// Deserialization constructor. The base restores the inherited state; this class's own
        /// fields come back through InternalDeserializeOwnedData.
        /// </summary>
        protected Jour(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// This adds nothing of its own. The calendar and the date go through the owned-data
        /// writer, not through SerializationInfo.
        /// </summary>
        [System.Security.SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// The write order must match InternalDeserializeOwnedData exactly: calendar first as an
        /// Int32, then the date.
        /// </summary>
        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
            base.InternalSerializeOwnedData(writer, context);

            // Local fields.
            writer.WriteOptimized((Int32)this.InnerCalendrier);
            // The date is always a midnight value, because InitializeVariables builds it from
            // year, month and day only.
            writer.WriteOptimized(this.InnerDateJour);
        }

        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
            // The base data is read before the local fields, mirroring the write order.
            base.InternalDeserializeOwnedData(reader, context);

            // Local fields.
            this.InnerCalendrier = (TypeCalendrier)reader.ReadOptimizedInt32();
            // Reading these two fields in a different order from the writer would mix up the
            // calendar and the date.
            this.InnerDateJour = reader.ReadOptimizedDateTime();
        }

        public Jour Copy() => (Jour)this.CopyCore();

        #endregion

        #region CONSTRUCTEURS

        ///<summary>Construire une nouvelle instance d'un I-Objet pour servir de référence.</summary>
        ///¬
        ///<param name="dt">La date souhaitée.</param>
        public Jour(DateTime dt)
            : this(dt, TypeCalendrier.FranceAlsaceMoselle)
        {
        }

        ///<summary>Construire une nouvelle instance d'un I-Objet pour servir de référence.</summary>
        ///¬
        ///<param name="dt">La date souhaitée.</param>
        ///<param name="cal">Le type du calendrier qui servira de référence à l'objet.</param>
        public Jour(DateTime dt, TypeCalendrier cal)
        {   
            // Only the date part of dt is kept, so any time of day is dropped. For example, 14:30
            // on a given day becomes midnight of that day.
            InitializeVariables(dt.Year, dt.Month, dt.Day, cal);
        }

        ///<summary>Construire une nouvelle instance d'un I-Objet pour servir de référence.</summary>
        ///¬
        ///<param name="sAnnee">L'Année souhaitée.</param>
        ///<param name="sMois">Le Mois souhaité.</param>
        ///<param name="sJour">Le Jour souhaité.</param>
        public Jour(string sAnnee, string sMois, string sJour)
            : this(sAnnee, sMois, sJour, TypeCalendrier.FranceAlsaceMoselle)
        {
        }

        ///<summary>Construire une nouvelle instance d'un I-Objet pour servir de référence.</summary>
        ///¬
        ///<param name="sAnnee">L'Année souhaitée.</param>
        ///<param name="sMois">Le Mois souhaité.</param>
        ///<param name="sJour">Le Jour souhaité.</param>
        ///<param name="cal">Le type du calendrier qui servira de référence à l'objet.</param>
        public Jour(string sAnnee, string sMois, string sJour, TypeCalendrier cal)
        {
            //vérifications
            if (string.IsNullOrWhiteSpace(sAnnee)) throw new ArgumentNullException(nameof(sAnnee));
            // A blank string is treated like null here, so whitespace-only input throws
            // ArgumentNullException rather than ArgumentException.
            if (string.IsNullOrWhiteSpace(sMois)) throw new ArgumentNullException(nameof(sMois));
            if (string.IsNullOrWhiteSpace(sJour)) throw new ArgumentNullException(nameof(sJour));

            // Trimming happens before the length checks, so " 24 " counts as a two-digit year.
            sAnnee = sAnnee.Trim();
            sMois = sMois.Trim();
            sJour = sJour.Trim();

            // Only 2-digit and 4-digit years are accepted. Three digits and five or more digits
            // throw.
            if (sAnnee.Length != 2 && sAnnee.Length != 4)
                throw new ArgumentException(CB_Objets_References.Jour_New_Year_ArgumentException);

            // A two-digit year takes its century from the current year. For example, "16" read in
            // 2024 gives "20" + "16" = 2016, never 1916.
            if (sAnnee.Length == 2)
            {
                //vous partez du principe que l'année est dans le même siècle
                string currentYear = DateTime.Now.Year.ToNumberFixedString(4);
                //pas substring(0,2), trouduc !! c'est 2016 qu'il faut tronquer !!!
                sAnnee = currentYear.Substring(0, currentYear.Length - 2) + sAnnee;
            }

            // This catches non-numeric text such as "20ab" after any century prefix has been
            // added.
            if (!int.TryParse(sAnnee, out int annee))
            {
                //La chaîne ne peut pas être convertie en un entier.
                throw new ArgumentException(CB_Objets_References.Jour_New_Parse_ArgumentException);
            }

            // Months longer than two characters are refused before parsing, so "012" throws even
            // though it would parse as 12.
            if (sMois.Length > 2) throw new ArgumentException(CB_Objets_References.Jour_New_Month_ArgumentException);

            if (sMois.Length == 1)
            {
                // The zero padding does not change the parsed value. "7" and "07" both give 7.
                sMois = "0" + sMois;
            }

            if (!int.TryParse(sMois, out int mois))
            {
                //La chaîne ne peut pas être convertie en un entier.
                throw new ArgumentException(CB_Objets_References.Jour_New_Parse_ArgumentException);
            }

            // Like the month, the day is refused above two characters before parsing.
            if (sJour.Length > 2) throw new ArgumentException(CB_Objets_References.Jour_New_Day_ArgumentException);

            if (sJour.Length == 1)
            {
                sJour = "0" + sJour;
            }

            if (!int.TryParse(sJour, out int jour))
            {
                //La chaîne ne peut pas être convertie en un entier.
                throw new ArgumentException(CB_Objets_References.Jour_New_Parse_ArgumentException);
            }

            // Range checks happen here, not in the parsing steps above, so "13" as a month passes
            // parsing and fails there.
            this.InitializeVariables(annee, mois, jour, cal);
        }

        ///<summary>Construire une nouvelle instance d'un I-Objet pour servir de référence.</summary>
        ///¬
        ///<param name="iAnnee">L'Année souhaitée.</param>
        ///<param name="iMois">Le Mois souhaité.</param>
        ///<param name="iJour">Le Jour souhaité.</param>
        public Jour(int iAnnee, int iMois, int iJour)
            : this(iAnnee, iMois, iJour, TypeCalendrier.FranceAlsaceMoselle)
        {
        }

        ///<summary>Construire une nouvelle instance d'un I-Objet pour servir de référence.</summary>
        ///¬
        ///<param name="iAnnee">L'Année souhaitée.</param>
        ///<param name="iMois">Le Mois souhaité.</param>
        ///<param name="iJour">Le Jour souhaité.</param>
        ///<param name="cal">Le type du calendrier qui servira de référence à l'objet.</param>
        public Jour(int iAnnee, int iMois, int iJour, TypeCalendrier cal)
        {
            // The int overloads skip all string checks. The range checks in InitializeVariables
            // still apply.
            this.InitializeVariables(iAnnee, iMois, iJour, cal);
        }

        ///<summary>Initialiser les variables de l'objet.</summary>
        ///¬
        ///<param name="iAnnee">L'Année souhaitée.</param>
        ///<param name="iMois">Le Mois souhaité.</param>
        ///<param name="iJour">Le Jour souhaité.</param>
        ///<param name="cal">Le type du calendrier qui servira de référence à l'objet.</param>
        private void InitializeVariables(int iAnnee, int iMois, int iJour, TypeCalendrier cal)
        {
            //contrôles des paramètres sur les listes PLC pour ne pas saturer le processeur ultérieurement
            if (iAnnee < 100 || iAnnee > 9999) throw new ArgumentException(CB_Objets_References.Jour_InitializeVariables_Year_ArgumentException);

            // The year must be in 100..9999. This also limits how long the holiday and day lists
            // built from this date can get.
            if (iMois < 1 || iMois > 12) throw new ArgumentException(CB_Objets_References.Jour_InitializeVariables_Month_ArgumentException);

            // The day is only checked against 1..31 here. An impossible date such as 30 February
            // still makes the DateTime constructor throw ArgumentOutOfRangeException.
            if (iJour < 1 || iJour > 31) throw new ArgumentException(CB_Objets_References.Jour_InitializeVariables_Day_ArgumentException);

            // The calendar is set before the date. If the DateTime constructor throws, no instance
            // comes out anyway.
            this.InnerCalendrier = cal;
            this.InnerDateJour = new DateTime(iAnnee, iMois, iJour);
        }

        #endregion

        #region PROPRIETES PRIVEES

        /// <summary>
        /// Always midnight of the day, because it is set only from year, month and day, or restored
        /// from serialized data.
        /// </summary>
        private DateTime InnerDateJour { get; set; }

        private TypeCalendrier InnerCalendrier { get; set; }

        #endregion

        #region METHODES

        ///<summary>Comparer l'objet à un autre.</summary>
        ///¬
        ///<param name="other">Un autre objet du même type.</param>
        public int CompareTo(Jour other)
        {
            // A null comparand throws here, whereas the < and > operators simply return false for
            // null.
            if (other == null)
            {
                throw new ArgumentNullException(nameof(other));
            }

            // Only the dates are compared; the calendar type takes no part in the ordering.
            return this.InnerDateJour.CompareTo(other.Date);
        }

        ///<summary>Tester si l'objet est égal à un autre.</summary>
        ///¬
        ///<param name="obj">Un object d'une classe héritée de la classe actuelle.</param>
        public override bool Equals(object obj)
        {
            // A non-Jour object or null yields false rather than throwing.
            Jour otherJour = obj as Jour;

            if (otherJour == null)
            {
                return false;
            }
            else
            {
                // Equality looks at the date alone, so two days with different calendars compare
                // equal.
                return this.Date == otherJour.Date;
            }
        }

        ///<summary>Retourner le code de hachage de l'objet.</summary>
        public override int GetHashCode()
        {
            // The hash uses the date alone, matching Equals.
            return this.InnerDateJour.GetHashCode();
        }

        ///<summary>Retourner la valeur textuelle de la date au format de date brève.</summary>
        public override string ToString()
        {
            // The output follows the current culture's short date pattern, so the same day can
            // print differently per thread culture.
            return this.InnerDateJour.ToShortDateString();
        }

        #endregion

        #region PROPRIETES
        ///<summary>Retourner le type du calendrier auquel appartient le jour du calendrier.</summary>
        public TypeCalendrier TypeCalendrier => this.InnerCalendrier;

        ///<summary>Retourner l'année du jour.</summary>
        public Annee Annee => new Annee(this.InnerDateJour);

        ///<summary>Retourner le mois du jour.</summary>
        public Mois Mois => new Mois(this.InnerDateJour);

        ///<summary>Retourner la date du jour.</summary>
        public DateTime Date => this.InnerDateJour;

        ///<summary>Retourner le numéro du jour.</summary>
        public int NumeroJour => this.InnerDateJour.Day;

        ///<summary>Retourner le nom du jour.</summary>
        public DayOfWeek NomJour => this.InnerDateJour.DayOfWeek;

        ///<summary>Retourner la semaine du jour.</summary>
        public Semaine Semaine => new Semaine(this.InnerDateJour);

        ///<summary>Retourner la situation temporelle du jour par rapport à la date du jour.</summary>
        public SituationTemporelle Situation
        {
            // Recomputed on every read against the current local date, so the result can change
            // across midnight.
            get
            {
                // Both sides are midnight values, so the comparison is day against day, with no
                // time of day involved.
                Jour sameDay = Aujourdhui;

                //---

                if (this < sameDay) return SituationTemporelle.Passe;
                else if (this > sameDay) return SituationTemporelle.Futur;
                else return SituationTemporelle.Present;
            }
        }
        #endregion

        #region METHODES

        ///<summary>Retourner la valeur textuelle de la date selon un format de date(string.Cf. MSDN Microsoft-DateTime.ToString()).</summary>
        public string GetLibelle(string format)
        {
            // An empty or whitespace format is refused instead of falling back to the default "G"
            // format.
            if (string.IsNullOrWhiteSpace(format)) throw new ArgumentNullException(nameof(format));

            // Formatting uses the current culture, as ToString does.
            return this.InnerDateJour.ToString(format, CultureInfo.CurrentCulture);
        }
        #endregion

        #region OPERATEURS
        /// <summary>
        /// The casts to object stop these null checks from calling this operator again.
        /// </summary>
        public static bool operator ==(Jour jo1, Jour jo2)
        {
            #region NULL VALUES

            {
                // A null on one side only is never equal.
                if ((object)jo1 == null && (object)jo2 != null)
                    return false;

                // Two nulls are equal.
                if ((object)jo1 == null && (object)jo2 == null)
                    return true;

                // This mirrors the first check, with the non-null value on the left.
                if ((object)jo1 != null && (object)jo2 == null)
                    return false;
            }

            #endregion

            // Both operands are non-null here, so this ends in the overridden Equals, which
            // compares dates only.
            return Object.Equals(jo1, jo2);
        }

        /// <summary>
        /// Built on == so that null handling stays the same in both operators.
        /// </summary>
        public static bool operator !=(Jour jo1, Jour jo2) => !(jo1 == jo2);

        /// <summary>
        /// Any null operand makes this return false, so nulls never order against anything.
        /// </summary>
        public static bool operator <(Jour jo1, Jour jo2)
        {
            #region NULL VALUES

            {
                // Unlike CompareTo, which throws on null, this returns false.
                if ((object)jo1 == null)
                    return false;

                // A null right operand also returns false rather than throwing.
                if ((object)jo2 == null)
                    return false;
            }

            #endregion

            // Only the dates are compared; the calendar plays no part.
            return jo1.Date < jo2.Date;
        }

        /// <summary>
        /// Any null operand makes this return false, as for &lt;.
        /// </summary>
        public static bool operator >(Jour jo1, Jour jo2)
        {
            #region NULL VALUES

            {
                // Same null rule as the other ordering operators.
                if ((object)jo1 == null)
                    return false;

                // A null right operand returns false rather than throwing.
                if ((object)jo2 == null)
                    return false;
            }

            #endregion

            // Only the dates are compared; the calendar plays no part.
            return jo1.Date > jo2.Date;
        }

        /// <summary>
        /// With a null operand this returns false even when both are null, whereas == returns true.
        /// </summary>
        public static bool operator <=(Jour jo1, Jour jo2)
        {
            #region NULL VALUES

            {
                // Same null rule as the other ordering operators.
                if ((object)jo1 == null)
                    return false;

                // A null right operand returns false rather than throwing.
                if ((object)jo2 == null)
                    return false;
            }

            #endregion

            // Only the dates are compared; the calendar plays no part.
            return jo1.Date <= jo2.Date;
        }

        /// <summary>
        /// With a null operand this returns false even when both are null.
        /// </summary>
        public static bool operator >=(Jour jo1, Jour jo2)
        {
            #region NULL VALUES

            {
                // Same null rule as the other ordering operators.
                if ((object)jo1 == null)
                    return false;

                // A null right operand returns false rather than throwing.
                if ((object)jo2 == null)
                    return false;
            }

            #endregion

            // Only the dates are compared; the calendar plays no part.
            return jo1.Date >= jo2.Date;
        }
        #endregion

        #region METHODES STATICS

        ///<summary>Retourner l'instance de la date du jour.</summary>
        public static Jour Aujourdhui => new Jour(DateTime.Now);

        ///<summary>Déterminer si la date spécifiée est un jour férié selon un calendrier donné.</summary>
        ///¬
        ///<param name="day">Le jour du test.</param>
        public static bool EstJourFerie(Jour day)
        {
            //vérifications
            if (day == null) throw new ArgumentNullException(nameof(day));

            //---

            return EstJourFerie(day.Date, day.TypeCalendrier);
        }

        ///<summary>Déterminer si la date spécifiée est un jour férié selon un calendrier donné.</summary>
        ///¬
        ///<param name="dt">La date du test.</param>
        ///<param name="cal">Le type du calendrier.</param>
        public static bool EstJourFerie(DateTime dt, TypeCalendrier cal)
        {
            //vérifications
            if (dt == default(DateTime)) throw new ArgumentNullException(nameof(dt));

            //---

            return new JoursFeriesSet(new Annee(dt), cal).Contains(dt);
        }

        ///<summary>Déterminer si la date spécifiée est un jour ouvrable selon un calendrier donné.</summary>
        ///¬
        ///<param name="day">Le jour du test.</param>
        public static bool EstJourOuvrable(Jour day)
        {
            //vérifications
            if (day == null) throw new ArgumentNullException(nameof(day));

            //---

            return EstJourOuvrable(day.Date, day.TypeCalendrier);
        }

        ///<summary>Déterminer si la date spécifiée est un jour ouvrable selon un calendrier donné.</summary>
        ///¬
        ///<param name="dt">La date du test.</param>
        ///<param name="cal">Le type du calendrier.</param>
        public static bool EstJourOuvrable(DateTime dt, TypeCalendrier cal)
        {
            // EstJourFerie throws on default(DateTime), so this method rejects that value too.
            bool bEstJF = EstJourFerie(dt, cal);

            // Sunday is never a working day (ouvrable), whatever the holiday list says. Saturday
            // counts as one unless it is a holiday.
            if (dt.DayOfWeek == DayOfWeek.Sunday) return false;

            // For any other day, only a holiday makes it non-working.
            return !bEstJF;
        }

        ///<summary>Déterminer si la date spécifiée est un jour considéré comme travaillé selon un calendrier donné.</summary>
        ///¬
        ///<param name="day">Le jour du test.</param>
        ///<param name="jourTravail">Les jours travaillés.</param>
        public static bool EstJourOuvre(Jour day, WorkingDays jourTravail)
        {
            //vérifications
            if (day == null) throw new ArgumentNullException(nameof(day));
            // The list of worked days must be given. An empty list makes every date return false.
            if (jourTravail == null) throw new ArgumentNullException(nameof(jourTravail));

            //---

            return EstJourOuvre(day.Date, day.TypeCalendrier, jourTravail);
        }

        ///<summary>Déterminer si la date spécifiée est un jour considéré comme travaillé selon un calendrier donné.</summary>
        ///¬
        ///<param name="dt">La date du test.</param>
        ///<param name="cal">Le type du calendrier.</param>
        ///<param name="jourTravail">Les jours travaillés.</param>
        public static bool EstJourOuvre(DateTime dt, TypeCalendrier cal, WorkingDays jourTravail)
        {
            //vérifications
            if (dt == default(DateTime)) throw new ArgumentNullException(nameof(dt));
            // Both checks run before the holiday set is built.
            if (jourTravail == null) throw new ArgumentNullException(nameof(jourTravail));

            //---

            bool bEstJF = EstJourFerie(dt, cal);

            // This is false for Sundays and for holidays.
            bool bJourOuvre = EstJourOuvrable(dt, cal);

            // If Sunday is a worked day, only holidays are excluded, so a non-holiday Sunday can
            // pass.
            if (jourTravail.Contains(DayOfWeek.Sunday))
            {
                // A holiday is excluded even when its weekday is in the worked list.
                if (bEstJF) return false;
            }
            else
            {
                // Without Sunday in the list, a day must be a working day (ouvrable), meaning
                // neither Sunday nor a holiday.
                if (!bJourOuvre) return false;
            }

            //---

            foreach (DayOfWeek d in jourTravail)
            {
                // The weekday must also appear in jourTravail. For example, with Monday to Friday,
                // a non-holiday Saturday is a working day (ouvrable) but not a worked day here.
                if (dt.DayOfWeek == d) return true;
            }

            // A weekday that is not in the list, including every date when the list is empty, is
            // not a worked day.
            return false;
        }


        ///<summary>Retourner la liste des jours du mois.</summary>
        ///¬
        ///<param name="month">Le mois cible.</param>
        public static JourCollection GetAllDaysOfMonth(Mois month)
        {
            //vérifications
            if (month == null) throw new ArgumentNullException(nameof(month));

            //---

            return GetDays(month.PremierJour, month.DernierJour, TypeCalendrier.FranceAlsaceMoselle);
        }

        ///<summary>Retourner la liste des jours du mois.</summary>
        ///¬
        ///<param name="month">Le mois cible.</param>
        ///<param name="cal">Le type du calendrier.</param>
        public static JourCollection GetAllDaysOfMonth(Mois month, TypeCalendrier cal)
        {
            //vérifications
            if (month == null) throw new ArgumentNullException(nameof(month));
            // NONE is refused here so the error names this method rather than coming from GetDays.
            if (cal == TypeCalendrier.NONE) throw new ArgumentException(CB_Objets_References.Jour_GetAllDaysOfMonth_Calendrier_ArgumentException.ToFormatInvariant(cal));

            //---

            return GetDays(month.PremierJour, month.DernierJour, cal);
        }

        ///<summary>Retourner la liste des jours de l'année (jusqu'à aujourd'hui).</summary>
        ///¬
        ///<param name="fromAnnee">L'année de début.</param>
        public static JourCollection GetDays(Annee fromAnnee)
        {
            //vérifications
            if (fromAnnee == null) throw new ArgumentNullException(nameof(fromAnnee));

            //---

            return GetDays(fromAnnee.PremierJour, DateTime.Now, TypeCalendrier.FranceAlsaceMoselle);
        }

        ///<summary>Retourner la liste des jours de l'année (jusqu'à aujourd'hui).</summary>
        ///¬
        ///<param name="fromAnnee">L'année de début.</param>
        ///<param name="cal">Le type du calendrier.</param>
        public static JourCollection GetDays(Annee fromAnnee, TypeCalendrier cal)
        {
            //vérifications
            if (fromAnnee == null) throw new ArgumentNullException(nameof(fromAnnee));

            //---

            return GetDays(fromAnnee.PremierJour, DateTime.Now, cal);
        }
        
        ///<summary>Retourner la liste des jours.</summary>
        ///¬
        ///<param name="fromAnnee">L'année de début.</param>
        ///<param name="toAnnee">L'année de fin.</param>
        public static JourCollection GetDays(Annee fromAnnee, Annee toAnnee)
        {
            //vérifications
            if (fromAnnee == null) throw new ArgumentNullException(nameof(fromAnnee));
            // Both bounds must be given; the range runs from 1 January of the first year to the
            // last day of the final year.
            if (toAnnee == null) throw new ArgumentNullException(nameof(toAnnee));

            //---

            return GetDays(fromAnnee.PremierJour, toAnnee.DernierJour, TypeCalendrier.FranceAlsaceMoselle);
        }

        ///<summary>Retourner la liste des jours.</summary>
        ///¬
        ///<param name="fromAnnee">L'année de début.</param>
        ///<param name="toAnnee">L'année de fin.</param>
        ///<param name="cal">Le type du calendrier.</param>
        public static JourCollection GetDays(Annee fromAnnee, Annee toAnnee, TypeCalendrier cal)
        {
            //vérifications
            if (fromAnnee == null) throw new ArgumentNullException(nameof(fromAnnee));
            // If toAnnee is earlier than fromAnnee, GetDays throws.
            if (toAnnee == null) throw new ArgumentNullException(nameof(toAnnee));

            //---

            return GetDays(fromAnnee.PremierJour, toAnnee.DernierJour, cal);
        }

        ///<summary>Retourner la liste des jours du mois (jusqu'à aujourd'hui).</summary>
        ///¬
        ///<param name="fromMois">Le mois de début.</param>
        public static JourCollection GetDays(Mois fromMois)
        {
            //vérifications
            if (fromMois == null) throw new ArgumentNullException(nameof(fromMois));

            //---

            return GetDays(fromMois.PremierJour, DateTime.Now, TypeCalendrier.FranceAlsaceMoselle);
        }

        ///<summary>Retourner la liste des jours du mois (jusqu'à aujourd'hui).</summary>
        ///¬
        ///<param name="fromMois">Le mois de début.</param>
        ///<param name="cal">Le type du calendrier.</param>
        public static JourCollection GetDays(Mois fromMois, TypeCalendrier cal)
        {
            //vérifications
            if (fromMois == null) throw new ArgumentNullException(nameof(fromMois));

            //---

            return GetDays(fromMois.PremierJour, DateTime.Now, cal);
        }

        ///<summary>Retourner la liste des jours.</summary>
        ///¬
        ///<param name="fromMois">Le mois de début.</param>
        ///<param name="toMois">Le mois de fin.</param>
        public static JourCollection GetDays(Mois fromMois, Mois toMois)
        {
            //vérifications
            if (fromMois == null) throw new ArgumentNullException(nameof(fromMois));
            // Both bounds must be given; the range covers the first month's first day through the
            // last month's last day.
            if (toMois is null) throw new ArgumentNullException(nameof(toMois));

            //---

            return GetDays(fromMois.PremierJour, toMois.DernierJour, TypeCalendrier.FranceAlsaceMoselle);
        }

        ///<summary>Retourner la liste des jours.</summary>
        ///¬
        ///<param name="fromMois">Le mois de début.</param>
        ///<param name="toMois">Le mois de fin.</param>
        ///<param name="cal">Le type du calendrier.</param>
        public static JourCollection GetDays(Mois fromMois, Mois toMois, TypeCalendrier cal)
        {
            //vérifications
            if (fromMois is null) throw new ArgumentNullException(nameof(fromMois));
            // If toMois is earlier than fromMois, GetDays throws.
            if (toMois is null) throw new ArgumentNullException(nameof(toMois));

            //---

            return GetDays(fromMois.PremierJour, toMois.DernierJour, cal);
        }

        ///<summary>Retourner la liste des jours (jusqu'à aujourd'hui).</summary>
        ///¬
        ///<param name="fromDate">La date de début.</param>
        public static JourCollection GetDays(DateTime fromDate)
        {
            //vérifications
            if (fromDate == default(DateTime)) throw new ArgumentNullException(nameof(fromDate));

            //---

            return GetDays(fromDate, DateTime.Now, TypeCalendrier.FranceAlsaceMoselle);
        }

        ///<summary>Retourner la liste des jours (jusqu'à aujourd'hui).</summary>
        ///¬
        ///<param name="fromDate">La date de début.</param>
        ///<param name="cal">Le type du calendrier.</param>
        public static JourCollection GetDays(DateTime fromDate, TypeCalendrier cal)
        {
            //vérifications
            if (fromDate == default(DateTime)) throw new ArgumentNullException(nameof(fromDate));

            //---

            return GetDays(fromDate, DateTime.Now, cal);
        }

        ///<summary>Retourner la liste des jours.</summary>
        ///¬
        ///<param name="fromDate">La date de début.</param>
        ///<param name="toDate">La date de fin.</param>
        public static JourCollection GetDays(DateTime fromDate, DateTime toDate)
        {
            //vérifications
            if (fromDate == default(DateTime)) throw new ArgumentNullException(nameof(fromDate));
            // Both must be set; default(DateTime) is treated as missing.
            if (toDate == default(DateTime)) throw new ArgumentNullException(nameof(toDate));

            //---

            return GetDays(fromDate, toDate, TypeCalendrier.FranceAlsaceMoselle);
        }

        ///<summary>Retourner la liste des jours.</summary>
        ///¬
        ///<param name="fromDate">La date de début.</param>
        ///<param name="toDate">La date de fin.</param>
        ///<param name="cal">Le type du calendrier.</param>
        public static JourCollection GetDays(DateTime fromDate, DateTime toDate, TypeCalendrier cal)
        {
            //vérifications
            if (fromDate == default(DateTime)) throw new ArgumentNullException(nameof(fromDate));
            // default(DateTime) stands for missing, so 1 January of year 1 at midnight cannot be
            // used as a bound.
            if (toDate == default(DateTime)) throw new ArgumentNullException(nameof(toDate));
            // Jour refuses years below 100. Checking here fails before any day is built.
            if (fromDate.Year < 100) throw new ArgumentException(CB_Objets_References.Jour_GetDays_YearBegin_ArgumentException);
            // The same year rule applies to the end bound.
            if (toDate.Year < 100) throw new ArgumentException(CB_Objets_References.Jour_GetDays_YearEnd_ArgumentException);
            // An inverted range throws rather than returning an empty collection. Equal bounds
            // give one day.
            if (fromDate > toDate) throw new ArgumentException(CB_Objets_References.Jour_GetDays_ArgumentException.ToFormatInvariant(fromDate.ToShortDateString(), toDate.ToShortDateString()));
            // NONE is refused up front, because the holiday lookups on each day would throw for it
            // later.
            if (cal == TypeCalendrier.NONE) throw new ArgumentException(CB_Objets_References.Jour_GetDays_Calendrier_ArgumentException.ToFormatInvariant(cal));

            //---

            JourCollection outputColl = JourCollection.NewInstance();

            // Stepping starts at midnight of fromDate, so the end day is included whatever the
            // times of day. Called with DateTime.Now and a midnight start, today is included.
            for (DateTime iDate = fromDate.Date; iDate <= toDate; iDate = iDate.AddDays(1))
            {
                // Each Jour keeps only the date part, so the times on the loop variable do not
                // show in the result.
                outputColl.Add(new Jour(iDate, cal));
            }

            // The collection is fresh on each call and in ascending date order.
            return outputColl;
        }
        #endregion

    }
}
