/*
 * Represents a signed duration held as one total count of seconds. The day, hour, minute and
 * second components are kept as absolute values and are rebuilt from that total after the
 * constructor, Add and Subtract. Value turns the components back into a TimeSpan, negating them
 * when the total is negative. Equality compares those TimeSpans, while ordering compares the
 * totals. The + and - operators change their left operand in place and return it, and GetLibelle
 * renders the components as padded text in one of five layouts.
 */
using GallaTor.Extensions;
using System;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;

namespace GallaTor.TimeDateHelpers
{
	public class Duree
	{
		/// <summary>
		/// Only whole days, hours, minutes and seconds are taken from the TimeSpan, so its
		/// milliseconds are dropped; a negative TimeSpan gives negative parts, so the sum computed
		/// below is negative too.
		/// </summary>
		public Duree(TimeSpan tSpan)
			: this(tSpan.Days, tSpan.Hours, tSpan.Minutes, tSpan.Seconds)
		{ }

		/// <summary>
		/// Arguments need not be normalised: (0, 0, 90, 0) gives a total of 5400 seconds, which
		/// MajComposantesFromSeconds then splits into 1 hour and 30 minutes.
		/// </summary>
		public Duree(int jours, int heures, int minutes, int secondes)
		{
			long dureeToutJours = jours * 24 * 60 * 60;
			long dureeToutesHeures = heures * 60 * 60;
			long dureeToutesMinutes = minutes * 60;

			DureeTotaleSecondes = dureeToutJours + dureeToutesHeures + dureeToutesMinutes + secondes;
			MajComposantesFromSeconds();
		}

		/// <summary>
		/// The sign lives only here, since the component properties are always rebuilt as
		/// non-negative values from this total.
		/// </summary>
		public long DureeTotaleSecondes { get; private set; }

		public bool EstDureeNegative
		{
			get { return DureeTotaleSecondes < 0; }
		}

		public int Heures { get; private set; }

		public int Jours { get; private set; }

		public int Minutes { get; private set; }

		public int Secondes { get; private set; }

		[SuppressMessage("Ponctuation", "S1125:Boolean literals should not be redundant", Justification = "<En attente>")]
		public TimeSpan Value
		{
			get
			{
				if (EstDureeNegative == true)
				{
					// Components are magnitudes, so they are negated together: a total of -3725
					// yields a TimeSpan of -(0 days, 1 h, 2 min, 5 s).
					return new TimeSpan(Jours * -1, Heures * -1, Minutes * -1, Secondes * -1);
				}
				else
				{
					return new TimeSpan(Jours, Heures, Minutes, Secondes);
				}
			}
		}

		/// <summary>
		/// Calls Subtract on dur1, so dur1 itself holds the difference afterwards and the returned
		/// object is that same instance; a null dur2 throws from Subtract, and + behaves the same
		/// way through Add.
		/// </summary>
		public static Duree operator -(Duree dur1, Duree dur2)
		{
			dur1.Subtract(dur2);
			return dur1;
		}

		public static bool operator !=(Duree dur1, Duree dur2)
		{
			// réutilisation de l'opérateur ==
			return !(dur1 == dur2);
		}

		public static Duree operator +(Duree dur1, Duree dur2)
		{
			dur1.Add(dur2);
			return dur1;
		}

		/// <summary>
		/// A null on either side makes this and the other three ordering operators return false, so
		/// with a null operand both a &lt; b and a &gt;= b are false.
		/// </summary>
		public static bool operator <(Duree dur1, Duree dur2)
		{
			if (dur1 == null)
			{
				return false;
			}
			else if (dur2 == null)
			{
				return false;
			}
			else
			{
				return dur1.DureeTotaleSecondes < dur2.DureeTotaleSecondes;
			}
		}

		public static bool operator <=(Duree dur1, Duree dur2)
		{
			if (dur1 == null)
			{
				return false;
			}
			else if (dur2 == null)
			{
				return false;
			}
			else
			{
				return dur1.DureeTotaleSecondes <= dur2.DureeTotaleSecondes;
			}
		}

		/// <summary>
		/// Non-null operands are equal when their Value TimeSpans match, which amounts to equal
		/// totals at one-second precision.
		/// </summary>
		public static bool operator ==(Duree dur1, Duree dur2)
		{
			if (dur1 is null && dur2 is not null)
			{
				return false;
			}
			else if (dur1 is null && dur2 is null)
			{
				return true;
			}
			else if (dur1 is not null && dur2 is null)
			{
				return false;
			}
			else
			{
				return dur1.Value.Equals(dur2.Value);
			}
		}

		public static bool operator >(Duree dur1, Duree dur2)
		{
			if (dur1 == null)
			{
				return false;
			}
			else if (dur2 == null)
			{
				return false;
			}
			else
			{
				return dur1.DureeTotaleSecondes > dur2.DureeTotaleSecondes;
			}
		}

		public static bool operator >=(Duree dur1, Duree dur2)
		{
			if (dur1 == null)
			{
				return false;
			}
			else if (dur2 == null)
			{
				return false;
			}
			else
			{
				return dur1.DureeTotaleSecondes >= dur2.DureeTotaleSecondes;
			}
		}

		public void Add(Duree duree)
		{
			if (duree == null)
			{
				throw new ArgumentNullException("duree");
			}

			DureeTotaleSecondes += duree.DureeTotaleSecondes;
			MajComposantesFromSeconds();
		}

		public override bool Equals(object obj)
		{
			Duree dur2 = obj as Duree;
			if (dur2 == null)
			{
				return false;
			}
			return this == dur2;
		}

		public override int GetHashCode()
		{
			// Built from the components, which are absolute values, so a duration and its negation
			// share a hash code; Equals still tells them apart through Value.
			return HashCode.Combine(Jours, Heures, Minutes, Secondes);
		}

		public void Subtract(Duree duree)
		{
			if (duree == null)
			{
				throw new ArgumentNullException("duree");
			}

			DureeTotaleSecondes -= duree.DureeTotaleSecondes;
			MajComposantesFromSeconds();
		}

		public override string ToString()
		{
			return Value.ToString();
		}

		/// <summary>
		/// The short layouts fold all hours into nbHeures and all minutes into nbMinutes, while the
		/// day layouts keep Heures below 24. For 1 day 2 h 3 min 4 s, MinuteSeconde gives 1563:04,
		/// HeureMinuteSeconde gives 26:03:04, HeureMinute gives 26:03 and JourHeureMinuteSeconde
		/// gives "1 jours 02:03:04".
		/// </summary>
		public string GetLibelle(FormatDuree format)
		{
			long nbHeures = (Jours * 24) + Heures;
			string heuresFixed = nbHeures.ToString(CultureInfo.InvariantCulture);
			// Pads to two digits only; larger values keep their full width, so 123 hours stays
			// 123.
			if (nbHeures < 10)
			{
				heuresFixed = "0{0}".ToFormatInvariant(nbHeures);
			}

			long nbMinutes = (nbHeures * 60) + Minutes;
			string minutesFixedAll = nbMinutes.ToString(CultureInfo.InvariantCulture);
			if (nbMinutes < 10)
			{
				minutesFixedAll = "0{0}".ToFormatInvariant(nbMinutes);
			}

			string heuresFixed2 = Heures.ToString(CultureInfo.InvariantCulture);
			if (Heures < 10)
			{
				heuresFixed2 = "0{0}".ToFormatInvariant(Heures);
			}
			string minutesFixed = Minutes.ToString(CultureInfo.InvariantCulture);
			if (Minutes < 10)
			{
				minutesFixed = "0{0}".ToFormatInvariant(Minutes);
			}
			string secondesFixed = Secondes.ToString(CultureInfo.InvariantCulture);
			if (Secondes < 10)
			{
				secondesFixed = "0{0}".ToFormatInvariant(Secondes);
			}

			if (format == FormatDuree.MinuteSeconde)
			{
				// A negative duration gets a single leading minus, because the padded parts are
				// built from magnitudes.
				if (EstDureeNegative == false)
				{
					return "{0}:{1}".ToFormatInvariant(minutesFixedAll, secondesFixed);
				}
				else
				{
					return "-{0}:{1}".ToFormatInvariant(minutesFixedAll, secondesFixed);
				}
			}
			else if (format == FormatDuree.HeureMinuteSeconde)
			{
				if (EstDureeNegative == false)
				{
					return "{0}:{1}:{2}".ToFormatInvariant(heuresFixed, minutesFixed, secondesFixed);
				}
				else
				{
					return "-{0}:{1}:{2}".ToFormatInvariant(heuresFixed, minutesFixed, secondesFixed);
				}
			}
			else if (format == FormatDuree.JourHeureMinuteSeconde)
			{
				if (EstDureeNegative == false)
				{
					return "{0} jours {1}:{2}:{3}".ToFormatInvariant(Jours, heuresFixed2, minutesFixed, secondesFixed);
				}
				else
				{
					return "-{0} jours {1}:{2}:{3}".ToFormatInvariant(Jours, heuresFixed2, minutesFixed, secondesFixed);
				}
			}
			else if (format == FormatDuree.HeureMinute)
			{
				if (EstDureeNegative == false)
				{
					return "{0}:{1}".ToFormatInvariant(heuresFixed, minutesFixed);
				}
				else
				{
					return "-{0}:{1}".ToFormatInvariant(heuresFixed, minutesFixed);
				}
			}
			else if (format == FormatDuree.JourHeureMinute)
			{
				if (EstDureeNegative == false)
				{
					return "{0} jours {1}:{2}".ToFormatInvariant(Jours, heuresFixed2, minutesFixed);
				}
				else
				{
					return "-{0} jours {1}:{2}".ToFormatInvariant(Jours, heuresFixed2, minutesFixed);
				}
			}
			else
			{
				// Any other FormatDuree value is rejected with an ArgumentException.
				throw new ArgumentException(CB_TimeDateHelpers.Duree_GetLibelle_ArgumentException.ToFormatInvariant(format));
			}
		}

		/// <summary>
		/// Splits the absolute total by successive division: 93784 s gives 1 day (86400) leaving
		/// 7384, then 2 h (7200) leaving 184, then 3 min leaving 4 s.
		/// </summary>
		private void MajComposantesFromSeconds()
		{
			long dureeTotaleResteSecondes = Math.Abs(DureeTotaleSecondes);

			Jours = (int)Math.Floor(dureeTotaleResteSecondes / 86400d);
			dureeTotaleResteSecondes -= Jours * 24 * 60 * 60;

			Heures = (int)Math.Floor(dureeTotaleResteSecondes / 3600d);
			dureeTotaleResteSecondes -= Heures * 60 * 60;

			Minutes = (int)Math.Floor(dureeTotaleResteSecondes / 60d);
			dureeTotaleResteSecondes -= Minutes * 60;

			Secondes = (int)dureeTotaleResteSecondes;
		}
	}
}
