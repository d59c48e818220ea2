/*
 * Models a calendar day as a DateTime at midnight, paired with a TypeCalendrier that defaults to
 * FranceAlsaceMoselle and selects which public holidays apply. Every constructor funnels into
 * InitializeVariables, which range-checks year, month and day before building Date. Equality,
 * ordering, hashing and CompareTo all go through Date. The static EstJourFerie, EstJourOuvrable
 * and EstJourOuvre checks build a JoursFeriesSet for the day's year and combine it with the
 * weekday. The GetDays overloads expand a year, month or date range into a ReadOnlyJourCollection
 * of consecutive days, using the current moment as the end when none is given.
 */
using GallaTor.Extensions;
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;

namespace GallaTor.TimeDateHelpers
{
	public sealed class Jour : IComparable<Jour>
	{
		public Jour(DateTime dt)
			: this(dt, TypeCalendrier.FranceAlsaceMoselle)
		{ }

		public Jour(DateTime dt, TypeCalendrier cal)
		{
			InitializeVariables(dt.Year, dt.Month, dt.Day, cal);
		}

		public Jour(DateOnly dt)
			: this(dt, TypeCalendrier.FranceAlsaceMoselle)
		{ }

		public Jour(DateOnly dt, TypeCalendrier cal)
		{
			InitializeVariables(dt.Year, dt.Month, dt.Day, cal);
		}

		public Jour(string sAnnee, string sMois, string sJour)
			: this(sAnnee, sMois, sJour, TypeCalendrier.FranceAlsaceMoselle)
		{ }

		/// <summary>
		/// Blank parts throw ArgumentNullException. After trimming, the year must be 2 or 4
		/// characters long and the month and day at most 2, and each part must parse as an integer
		/// before InitializeVariables checks its range.
		/// </summary>
		public Jour(string sAnnee, string sMois, string sJour, TypeCalendrier cal)
		{
			if (string.IsNullOrWhiteSpace(sAnnee))
			{
				throw new ArgumentNullException("sAnnee");
			}
			if (string.IsNullOrWhiteSpace(sMois))
			{
				throw new ArgumentNullException("sMois");
			}
			if (string.IsNullOrWhiteSpace(sJour))
			{
				throw new ArgumentNullException("sJour");
			}

			sAnnee = sAnnee.Trim();
			sMois = sMois.Trim();

			if (sAnnee.Length != 2 & sAnnee.Length != 4)
			{
				throw new ArgumentException(CB_TimeDateHelpers.Jour_New_Year_ArgumentException);
			}

			// A two-digit year takes its leading digits from the current year, so while that year
			// lies in the 2000s, "07" becomes "2007".
			if (sAnnee.Length == 2)
			{
				{
					var s = DateTime.Now.Year.ToNumberFixedString(4);
					sAnnee = s.Substring(0, s.Length - 2) + sAnnee;
				}
			}

			if (!int.TryParse(sAnnee, out int iAnnee))
			{
				throw new ArgumentException(CB_TimeDateHelpers.Jour_New_Parse_ArgumentException);
			}

			if (sMois.Length > 2)
			{
				throw new ArgumentException(CB_TimeDateHelpers.Jour_New_Month_ArgumentException);
			}

			// Padding to two digits does not change the parsed value: "7" and "07" both give 7.
			if (sMois.Length == 1)
			{
				sMois = "0" + sMois;
			}

			if (!int.TryParse(sMois, out int iMois))
			{
				throw new ArgumentException(CB_TimeDateHelpers.Jour_New_Parse_ArgumentException);
			}

			if (sJour.Length > 2)
			{
				throw new ArgumentException(CB_TimeDateHelpers.Jour_New_Day_ArgumentException);
			}

			if (sJour.Length == 1)
			{
				sJour = "0" + sJour;
			}

			if (!int.TryParse(sJour, out int iJour))
			{
				throw new ArgumentException(CB_TimeDateHelpers.Jour_New_Parse_ArgumentException);
			}

			InitializeVariables(iAnnee, iMois, iJour, cal);
		}

		public Jour(int iAnnee, int iMois, int iJour)
			: this(iAnnee, iMois, iJour, TypeCalendrier.FranceAlsaceMoselle)
		{ }

		public Jour(int iAnnee, int iMois, int iJour, TypeCalendrier cal)
		{
			InitializeVariables(iAnnee, iMois, iJour, cal);
		}

		/// <summary>
		/// Built from DateTime.Now, but only the year, month and day are kept, so comparisons with
		/// it ignore the time of day.
		/// </summary>
		public static Jour Aujourdhui { get { return new Jour(DateTime.Now); } }

		public TypeCalendrier TypeCalendrier { get; private set; }

		/// <summary>
		/// Annee, Mois and Semaine each build a new object from Date on every read.
		/// </summary>
		public Annee Annee
		{
			get
			{
				return new Annee(Date);
			}
		}

		public Mois Mois
		{
			get
			{
				return new Mois(Date);
			}
		}

		public DateTime Date { get; private set; }

		public int NumeroJour { get { return Date.Day; } }

		public DayOfWeek NomJour { get { return Date.DayOfWeek; } }

		public Semaine Semaine
		{
			get
			{
				return new Semaine(Date);
			}
		}

		/// <summary>
		/// Computed on each read against the current day, so the same Jour moves from Futur to
		/// Present to Passe as time goes by.
		/// </summary>
		public SituationTemporelle Situation
		{
			get
			{
				var jAujourdhui = Jour.Aujourdhui;
				if (this < jAujourdhui)
				{
					return SituationTemporelle.Passe;
				}
				else if (this == jAujourdhui)
				{
					return SituationTemporelle.Present;
				}
				else
				{
					return SituationTemporelle.Futur;
				}
			}
		}

		/// <summary>
		/// With two non-null operands this defers to the Equals override, that is, to Date
		/// equality. The null branches come first, so the null test inside Equals returns without
		/// reaching Object.Equals again.
		/// </summary>
		public static bool operator ==(Jour jo1, Jour jo2)
		{
			if (jo1 is null && jo2 is not null)
			{
				return false;
			}
			else if (jo1 is null && jo2 is null)
			{
				return true;
			}
			else if (jo1 is not null && jo2 is null)
			{
				return false;
			}
			else
			{
				return Object.Equals(jo1, jo2);
			}
		}

		public static bool operator !=(Jour jo1, Jour jo2)
		{
			// reutilisation de l'operateur ==
			return !(jo1 == jo2);
		}

		/// <summary>
		/// A null on either side makes every ordering operator return false.
		/// </summary>
		public static bool operator <(Jour jo1, Jour jo2)
		{
			if (jo1 == null)
			{
				return false;
			}
			else if (jo2 == null)
			{
				return false;
			}
			else
			{
				return jo1.Date < jo2.Date;
			}
		}

		public static bool operator >(Jour jo1, Jour jo2)
		{
			if (jo1 == null)
			{
				return false;
			}
			else if (jo2 == null)
			{
				return false;
			}
			else
			{
				return jo1.Date > jo2.Date;
			}
		}

		public static bool operator <=(Jour jo1, Jour jo2)
		{
			if (jo1 == null)
			{
				return false;
			}
			else if (jo2 == null)
			{
				return false;
			}
			else
			{
				return jo1.Date <= jo2.Date;
			}
		}

		public static bool operator >=(Jour jo1, Jour jo2)
		{
			if (jo1 == null)
			{
				return false;
			}
			else if (jo2 == null)
			{
				return false;
			}
			else
			{
				return jo1.Date >= jo2.Date;
			}
		}

		public static bool EstJourFerie(Jour day)
		{
			if (day == null)
			{
				throw new ArgumentNullException(nameof(day));
			}
			return EstJourFerie(day.Date, day.TypeCalendrier);
		}

		/// <summary>
		/// A default DateTime is treated as missing. The holiday set is rebuilt for the year of dt
		/// on each call, and membership is an exact DateTime match.
		/// </summary>
		public static bool EstJourFerie(DateTime dt, TypeCalendrier cal)
		{
			if (dt == default(DateTime))
			{
				throw new ArgumentNullException(nameof(dt));
			}

			var annee = new Annee(dt);
			var joursFeriesSet = new JoursFeriesSet(annee, cal);

			return joursFeriesSet.Contains(dt);
		}

		public static bool EstJourOuvrable(Jour day)
		{
			if (day == null)
			{
				throw new ArgumentNullException(nameof(day));
			}
			return EstJourOuvrable(day.Date, day.TypeCalendrier);
		}

		/// <summary>
		/// Only Sundays and holidays are excluded, so a Saturday counts. A default dt throws
		/// through EstJourFerie.
		/// </summary>
		public static bool EstJourOuvrable(DateTime dt, TypeCalendrier cal)
		{
			var estFerie = EstJourFerie(dt, cal);
			var estDimanche = dt.DayOfWeek == DayOfWeek.Sunday;

			return !estDimanche & !estFerie;
		}

		public static bool EstJourOuvre(Jour day, WorkingDays jourTravail)
		{
			if (day == null)
			{
				throw new ArgumentNullException(nameof(day));
			}

			if (jourTravail == null)
			{
				throw new ArgumentNullException(nameof(jourTravail));
			}

			return EstJourOuvre(day.Date, day.TypeCalendrier, jourTravail);
		}

		/// <summary>
		/// Applies two filters. When jourTravail includes Sunday, only holidays are ruled out;
		/// otherwise Sundays and holidays both are. Then the weekday of dt must appear in
		/// jourTravail. With Monday to Friday, a non-holiday Saturday passes the first filter but
		/// fails the second.
		/// </summary>
		public static bool EstJourOuvre(DateTime dt, TypeCalendrier cal, WorkingDays jourTravail)
		{
			if (dt == default(DateTime))
			{
				throw new ArgumentNullException(nameof(dt));
			}

			if (jourTravail == null)
			{
				throw new ArgumentNullException(nameof(jourTravail));
			}

			var estFerie = EstJourFerie(dt, cal);
			var estOuvrable = EstJourOuvrable(dt, cal);

			if (jourTravail.Contains(DayOfWeek.Sunday))
			{
				// Dimanche est un jour de travail dans ce cas, il faut donc vérifier les jours fériés
				if (estFerie)
				{
					return false;
				}
			}
			else
			{
				if (!estOuvrable)
				{
					return false;
				}
			}

			foreach (var jour in jourTravail)
			{
				if (dt.DayOfWeek == jour)
				{
					return true;
				}
			}
			return false;
		}

		public static ReadOnlyJourCollection GetAllDaysOfMonth(Mois month)
		{
			if (month == null)
			{
				throw new ArgumentNullException(nameof(month));
			}

			// Uses the default calendar, so it needs no None check.
			return GetDays(month.PremierJour, month.DernierJour, TypeCalendrier.FranceAlsaceMoselle);
		}

		public static ReadOnlyJourCollection GetAllDaysOfMonth(Mois month, TypeCalendrier cal)
		{
			if (month == null)
			{
				throw new ArgumentNullException(nameof(month));
			}

			if (cal == TypeCalendrier.None)
			{
				throw new ArgumentException(CB_TimeDateHelpers.Jour_GetAllDaysOfMonth_Calendrier_ArgumentException.ToFormatInvariant(cal));
			}

			return GetDays(month.PremierJour, month.DernierJour, cal);
		}

		public static ReadOnlyJourCollection GetDays(Annee fromAnnee)
		{
			if (fromAnnee == null)
			{
				throw new ArgumentNullException(nameof(fromAnnee));
			}

			// The single-bound overloads run up to DateTime.Now, so the result includes today and
			// grows by one day each day; a start later than now throws in the final overload.
			return GetDays(fromAnnee.PremierJour, DateTime.Now, TypeCalendrier.FranceAlsaceMoselle);
		}

		public static ReadOnlyJourCollection GetDays(Annee fromAnnee, TypeCalendrier cal)
		{
			if (fromAnnee == null)
			{
				throw new ArgumentNullException(nameof(fromAnnee));
			}

			return GetDays(fromAnnee.PremierJour, DateTime.Now, cal);
		}

		public static ReadOnlyJourCollection GetDays(Annee fromAnnee, Annee toAnnee)
		{
			if (fromAnnee == null)
			{
				throw new ArgumentNullException(nameof(fromAnnee));
			}
			if (toAnnee == null)
			{
				throw new ArgumentNullException(nameof(toAnnee));
			}

			return GetDays(fromAnnee.PremierJour, toAnnee.DernierJour, TypeCalendrier.FranceAlsaceMoselle);
		}

		public static ReadOnlyJourCollection GetDays(Annee fromAnnee, Annee toAnnee, TypeCalendrier cal)
		{
			if (fromAnnee == null)
			{
				throw new ArgumentNullException(nameof(fromAnnee));
			}
			if (toAnnee == null)
			{
				throw new ArgumentNullException(nameof(toAnnee));
			}

			return GetDays(fromAnnee.PremierJour, toAnnee.DernierJour, cal);
		}

		public static ReadOnlyJourCollection GetDays(Mois fromMois)
		{
			if (fromMois == null)
			{
				throw new ArgumentNullException(nameof(fromMois));
			}

			return GetDays(fromMois.PremierJour, DateTime.Now, TypeCalendrier.FranceAlsaceMoselle);
		}

		public static ReadOnlyJourCollection GetDays(Mois fromMois, TypeCalendrier cal)
		{
			if (fromMois == null)
			{
				throw new ArgumentNullException(nameof(fromMois));
			}

			return GetDays(fromMois.PremierJour, DateTime.Now, cal);
		}

		public static ReadOnlyJourCollection GetDays(Mois fromMois, Mois toMois)
		{
			if (fromMois == null)
			{
				throw new ArgumentNullException(nameof(fromMois));
			}
			if (toMois == null)
			{
				throw new ArgumentNullException(nameof(toMois));
			}

			return GetDays(fromMois.PremierJour, toMois.DernierJour, TypeCalendrier.FranceAlsaceMoselle);
		}

		public static ReadOnlyJourCollection GetDays(Mois fromMois, Mois toMois, TypeCalendrier cal)
		{
			if (fromMois == null)
			{
				throw new ArgumentNullException(nameof(fromMois));
			}

			if (toMois == null)
			{
				throw new ArgumentNullException(nameof(toMois));
			}

			return GetDays(fromMois.PremierJour, toMois.DernierJour, cal);
		}

		public static ReadOnlyJourCollection GetDays(DateTime fromDate)
		{
			if (fromDate == default(DateTime))
			{
				throw new ArgumentNullException(nameof(fromDate));
			}

			return GetDays(fromDate, DateTime.Now, TypeCalendrier.FranceAlsaceMoselle);
		}

		public static ReadOnlyJourCollection GetDays(DateTime fromDate, TypeCalendrier cal)
		{
			if (fromDate == default(DateTime))
			{
				throw new ArgumentNullException(nameof(fromDate));
			}

			return GetDays(fromDate, DateTime.Now, cal);
		}

		public static ReadOnlyJourCollection GetDays(DateTime fromDate, DateTime toDate)
		{
			if (fromDate == default(DateTime))
			{
				throw new ArgumentNullException(nameof(fromDate));
			}

			if (toDate == default(DateTime))
			{
				throw new ArgumentNullException(nameof(toDate));
			}

			return GetDays(fromDate, toDate, TypeCalendrier.FranceAlsaceMoselle);
		}

		public static ReadOnlyJourCollection GetDays(DateTime fromDate, DateTime toDate, TypeCalendrier cal)
		{
			if (fromDate == default(DateTime))
			{
				throw new ArgumentNullException(nameof(fromDate));
			}

			if (toDate == default(DateTime))
			{
				throw new ArgumentNullException(nameof(toDate));
			}

			// Years below 100 are rejected here because InitializeVariables would throw for every
			// generated day.
			if (fromDate.Year < 100)
			{
				throw new ArgumentException(CB_TimeDateHelpers.Jour_GetDays_YearBegin_ArgumentException);
			}

			if (toDate.Year < 100)
			{
				throw new ArgumentException(CB_TimeDateHelpers.Jour_GetDays_YearEnd_ArgumentException);
			}

			// Compares full DateTime values, time of day included.
			if (fromDate > toDate)
			{
				throw new ArgumentException(CB_TimeDateHelpers.Jour_GetDays_ArgumentException.ToFormatInvariant(fromDate.ToShortDateString(), toDate.ToShortDateString()));
			}

			if (cal == TypeCalendrier.None)
			{
				throw new ArgumentException(CB_TimeDateHelpers.Jour_GetDays_Calendrier_ArgumentException.ToFormatInvariant(cal));
			}

			var d = fromDate.Date;
			var list = new List<Jour>();
			// d starts at midnight of fromDate, and each Jour keeps only the date part.
			while (d <= toDate)
			{
				// toDate keeps its time, so a toDate at midnight is still included; a range from
				// one day to two days later at midnight yields three Jour objects.
				list.Add(new Jour(d, cal));
				d = d.AddDays(1);
			}

			return new ReadOnlyJourCollection(list);
		}

		public string GetLibelle(string format)
		{
			if (string.IsNullOrWhiteSpace(format))
			{
				throw new ArgumentNullException("format");
			}

			// Formats with the current culture, so day and month names follow the thread's
			// culture.
			return Date.ToString(format, CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// Unlike the operators, a null other throws here instead of returning a value.
		/// </summary>
		public int CompareTo(Jour other)
		{
			if (other == null)
			{
				throw new ArgumentNullException(nameof(other));
			}

			return this.Date.CompareTo(other.Date);
		}

		public override bool Equals(object obj)
		{
			Jour jo2 = obj as Jour;
			if (jo2 == null)
			{
				return false;
			}
			// Both Dates are midnight values built by InitializeVariables, so this is a day
			// comparison; the calendar type plays no part in equality.
			return Date == jo2.Date;
		}

		public override int GetHashCode()
		{
			// Date.Date equals Date here, which keeps the hash consistent with Equals.
			return Date.Date.GetHashCode();
		}

		public override string ToString()
		{
			return Date.ToShortDateString();
		}

		/// <summary>
		/// Checks year 100 to 9999, month 1 to 12 and day 1 to 31. A day past the month's end, such
		/// as 31 in month 4, passes these tests and is then rejected by the DateTime constructor
		/// with ArgumentOutOfRangeException.
		/// </summary>
		private void InitializeVariables(int iAnnee, int iMois, int iJour, TypeCalendrier cal)
		{
			if (iAnnee < 100 | iAnnee > 9999)
			{
				throw new ArgumentException(CB_TimeDateHelpers.Jour_InitializeVariables_Year_ArgumentException);
			}
			if (iMois < 1 | iMois > 12)
			{
				throw new ArgumentException(CB_TimeDateHelpers.Jour_InitializeVariables_Month_ArgumentException);
			}
			if (iJour < 1 | iJour > 31)
			{
				throw new ArgumentException(CB_TimeDateHelpers.Jour_InitializeVariables_Day_ArgumentException);
			}

			TypeCalendrier = cal;
			this.Date = new DateTime(iAnnee, iMois, iJour);
		}
	}
}
