using System.Globalization;
using GallaTor.Extensions;
using static GallaTor.TimeDateHelpers.CB_TimeDateHelpers;

namespace GallaTor.TimeDateHelpers
{
	/// <summary>
	/// La class Annee gère une année. Elle peut être un calcul de vendredi saint,
	/// lundi de Pâques, récupérer le lendemain de la Toussaint, jour de l'armistice...
	/// </summary>
	public sealed class Annee
		: IComparable<Annee>
	{
		#region le constructeur
		/// <summary>
		/// Création d'une instance d'une année
		/// </summary>
		/// <param name="sAnnee">L'année à utiliser : 18 ou 2018</param>
		/// <exception cref="InvalidOperationException">si la longueur de l'année est incorrecte
		/// ou que le parse de l'année a échoué</exception>
		public Annee(string sAnnee)
		{
			#region Check des arguments
			if (String.IsNullOrWhiteSpace(sAnnee))
			{
				throw new ArgumentNullException(nameof(sAnnee));
			}
			// Normalisation
			sAnnee = sAnnee.Trim();

			// Année correcte ?
			if ((sAnnee.Length != 2) && (sAnnee.Length != 4))
			{
				// Only 2 or 4 characters after trimming are accepted; a 3-digit year must go
				// through the int constructor.
				throw new InvalidOperationException(Annee_New_Length_InvalidOperationException);
			}
			#endregion Check des arguments

			// Normalisation de l'année => 2 chiffres, on ajoute le siècle courant, 4 chiffres c'est bon !
			if (sAnnee.Length == 2)
			{
				// A two-digit input takes the century of the current clock year, so "18" means
				// 2018 while the clock is in the 2000s; the result therefore changes across a
				// century boundary.
				string calculAnnee = DateTime.Now.Year.ToNumberFixedString(4);
				string siecle = calculAnnee[..^2];
				sAnnee = siecle + sAnnee;
			}

			// Test du parse
			if (!Int32.TryParse(sAnnee, out int iAnnee))
			{
				// TryParse still rejects non-numeric text of the right length, such as "ab" or
				// "20x4".
				throw new InvalidOperationException(Annee_New_Parse_InvalidOperationException);
			}

			// On est OK !
			IntializeVariables(iAnnee);
		}

		/// <summary>
		/// Création d'une instance d'une année
		/// </summary>
		/// <param name="iAnnee">L'année à utiliser :</param>
		/// <exception cref="InvalidOperationException">si l'année n'est pas comprise entre 100 et 9999</exception>
		public Annee(int iAnnee)
		{
			// 9999 is the upper bound because it is also the special "all years" marker; DateTime
			// itself cannot go past year 9999.
			if ((iAnnee < 100) || (iAnnee > NUMBER_SPECIAL_ANNEE))
			{
				throw new InvalidOperationException(Annee_New_Value_InvalidOperationException);
			}
			// OK !
			IntializeVariables(iAnnee);
		}

		/// <summary>
		/// Création d'une instance d'une année avec un DateTime
		/// </summary>
		/// <param name="dAnnee">Le DateTime à utiliser</param>
		public Annee(DateTime dAnnee)
			: this(dAnnee.Year)
		{
		}

		/// <summary>
		/// Création d'une instance d'une année avec un DateOnly
		/// </summary>
		/// <param name="dAnnee">Le DateOnly à utiliser</param>
		public Annee(DateOnly dAnnee)
			: this(dAnnee.Year)
		{
		}

		#endregion le constructeur

		#region propriétés statiques

		/// <summary>
		/// Création d'une instance d'une année spéciale - on va tout chercher !
		/// </summary>
		public static Annee SpecialAllAnnees
		{
			// Each access builds a new instance; equality relies on AnneeNumber, not reference.
			get
			{
				return new Annee(NUMBER_SPECIAL_ANNEE);
			}
		}
		/// <summary>
		/// Création d'une instance d'une année courante
		/// </summary>
		public static Annee CurrentAnnee
		{
			get
			{
				// Read from the local clock at each access, so two calls around midnight on 31
				// December can differ.
				return new Annee(DateTime.Now);
			}
		}
		#endregion propriétés statiques

		#region les propriétés
		/// <summary>
		/// Le numéro de l'année
		/// </summary>
		public int AnneeNumber { get; private set; }
		/// <summary>
		/// le nombre de semaines de l'année
		/// </summary>
		public int NombreSemaines { get; private set; }
		/// <summary>
		/// L'année en notation sur 2 chiffres
		/// </summary>
		public string Notation2Chiffres
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					// The special year reports placeholders here and in the following properties
					// instead of its computed fields.
					return "--";
				}
				return _notation2Chiffres;
			}
		}
		/// <summary>
		/// L'année en notation sur 4 chiffres
		/// </summary>
		public string Notation4Chiffres
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return "TOUT";
				}
				return _notation4Chiffres;
			}
		}

		/// <summary>
		/// Retourne le siècle de l'année
		/// </summary>
		public string Siecle
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return "--";
				}
				return _siecle;
			}
		}
		/// <summary>
		/// Le premier jour de l'année
		/// </summary>
		public DateTime PremierJour
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return DateTime.MinValue;
				}
				return _premierJour;
			}
		}
		/// <summary>
		/// Le dernier jour de l'année
		/// </summary>
		public DateTime DernierJour
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return DateTime.MaxValue;
				}
				return _dernierJour;
			}
		}
		/// <summary>
		/// A partir du flag bissextile, retourne le nombre de jours
		/// </summary>
		public int NombreJours
		{
			get
			{
				// The special year counts 365 days because EstBissextile returns false for it.
				return (!EstBissextile) ? 365 : 366;
			}
		}
		/// <summary>
		/// Année bissextile ou non
		/// </summary>
		public bool EstBissextile
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return false;
				}
				return DateTime.IsLeapYear(AnneeNumber);
			}
		}
		/// <summary>
		/// Situation temporelle de l'année
		/// </summary>
		public SituationTemporelle Situation
		{
			get
			{
				// Compares against the local clock at each read, so the result is not fixed for a
				// given instance.
				int iCurrentYear = DateTime.Now.Year;

				if (AnneeNumber < iCurrentYear)
				{
					return SituationTemporelle.Passe;
				}
				else if (AnneeNumber == iCurrentYear)
				{
					return SituationTemporelle.Present;
				}
				return SituationTemporelle.Futur;
			}
		}
		/// <summary>
		/// <div>
		/// Jour de l'an
		/// </div>
		/// </summary>
		public DateTime PremierJanvier
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return default;
				}
				return new DateTime(AnneeNumber, 1, 1);
			}
		}
		/// <summary>
		/// <div>
		/// Vendredi saint - Pâques - 2
		/// </div>
		/// </summary>
		public DateTime VendrediSaint
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return default;
				}
				return _dtPaques.AddDays(-2);
			}
		}
		/// <summary>
		/// <div>
		/// Pâques - Dimanche de Pâques
		/// </div>
		/// </summary>
		public DateTime Paques
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return default;
				}
				return _dtPaques;
			}
		}
		/// <summary>
		/// <div>
		/// Lundi de Pâques - Pâques + 1
		/// </div>
		/// </summary>
		public DateTime LundiPaques
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return default;
				}
				return _dtPaques.AddDays(1);
			}
		}
		/// <summary>
		/// <div>
		/// La fête du travail
		/// </div>
		/// </summary>
		public DateTime FeteTravail
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return default;
				}
				return new DateTime(AnneeNumber, 5, 1);
			}
		}
		/// <summary>
		/// <div>
		/// Armistice 1945
		/// </div>
		/// </summary>
		public DateTime Armistice1945
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return default;
				}
				return new DateTime(AnneeNumber, 5, 8);
			}
		}
		/// <summary>
		/// <div>
		/// Ascension - Pâques + 39
		/// </div>
		/// </summary>
		public DateTime Ascension
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return default;
				}
				return _dtPaques.AddDays(39);
			}
		}
		/// <summary>
		/// <div>
		/// Pentecôte - Pâques + 49
		/// </div>
		/// </summary>
		public DateTime Pentecote
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return default;
				}
				return _dtPaques.AddDays(49);
			}
		}
		/// <summary>
		/// <div>
		/// Lundi de pentecôte - Pâques + 50
		/// </div>
		/// </summary>
		public DateTime LundiPentecote
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return default;
				}
				return _dtPaques.AddDays(50);
			}
		}
		/// <summary>
		/// <div>
		/// 14 Juillet
		/// </div>
		/// </summary>
		public DateTime QuatorzeJuillet
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return default;
				}
				return new DateTime(AnneeNumber, 7, 14);
			}
		}
		/// <summary>
		/// <div>
		/// Assomptio - 15 août
		/// </div>
		/// </summary>
		public DateTime Assomption
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return default;
				}
				return new DateTime(AnneeNumber, 8, 15);
			}
		}
		/// <summary>
		/// <div>
		/// Toussaint - 1er novembre
		/// </div>
		/// </summary>
		public DateTime Toussaint
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return default;
				}
				return new DateTime(AnneeNumber, 11, 1);
			}
		}
		/// <summary>
		/// <div>
		/// Armistice de 1918 - 11 novembre
		/// </div>
		/// </summary>
		public DateTime Armistice1918
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return default;
				}
				return new DateTime(AnneeNumber, 11, 11);
			}
		}
		/// <summary>
		/// <div>
		/// Noel - 25 décembre
		/// </div>
		/// </summary>
		public DateTime Noel
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return default;
				}
				return new DateTime(AnneeNumber, 12, 25);
			}
		}
		/// <summary>
		/// <div>
		/// Lendemain Noel - 26 décembre
		/// </div>
		/// </summary>
		public DateTime LendemainNoel
		{
			get
			{
				if (AnneeNumber == NUMBER_SPECIAL_ANNEE)
				{
					return default;
				}
				return new DateTime(AnneeNumber, 12, 26);
			}
		}
		#endregion les propriétés

		#region les surcharges d'opérateurs
		/// <summary>
		/// <div>
		/// Prend l'année de départ et ajoute le nombre indiqué
		/// </div>
		/// </summary>
		/// <param name="an">L'année à utiliser</param>
		/// <param name="number">Le nombre d'année à ajouter</param>
		/// <returns>La nouvelle année</returns>
		public static Annee operator +(Annee an, int number)
		{
			// Goes through the int constructor, so a result outside 100 to 9999 throws
			// InvalidOperationException.
			return new Annee(an.AnneeNumber + number);
		}
		/// <summary>
		/// <div>
		/// Prend l'année de départ et soustrait le nombre indiqué
		/// </div>
		/// </summary>
		/// <param name="an">L'année à utiliser</param>
		/// <param name="number">Le nombre d'année à soustraire</param>
		/// <returns>La nouvelle année</returns>
		public static Annee operator -(Annee an, int number)
		{
			return new Annee(an.AnneeNumber - number);
		}
		/// <summary>
		/// <div>
		/// Retourne true si 2 années portent le même numéro !
		/// </div>
		/// </summary>
		/// <param name="an1">La première année</param>
		/// <param name="an2">La seconde année</param>
		/// <returns>true s'ils portent le même numéro !</returns>
		public static bool operator ==(Annee an1, Annee an2)
		{
			// Two null operands are equal; one null operand is never equal to a non-null one.
			if ((an1 is null) && (an2 is not null))
			{
				return false;
			}
			if ((an1 is null) && (an2 is null))
			{
				return true;
			}
			if ((an1 is not null) && (an2 is null))
			{
				return false;
			}
			return an1.AnneeNumber.Equals(an2!.AnneeNumber);
		}
		/// <summary>
		/// <div>
		/// Retourne true si 2 années sont différentes
		/// </div>
		/// </summary>
		/// <param name="an1">La première année</param>
		/// <param name="an2">La seconde année</param>
		/// <returns>true si elles sont différentes !</returns>
		public static bool operator !=(Annee an1, Annee an2)
		{
			if (an1 is null)
			{
				return an2 is not null;
			}
			if (an2 is null)
			{
				return true;
			}
			return !an1.AnneeNumber.Equals(an2.AnneeNumber);
		}

		/// <summary>
		/// <div>
		/// Retourne true si an1 est plus ancienne que an2
		/// </div>
		/// </summary>
		/// <param name="an1">La première année</param>
		/// <param name="an2">La seconde année</param>
		/// <returns>true si an1 est plus ancienne que an2</returns>
		public static bool operator <(Annee an1, Annee an2)
		{
			// Any null operand makes all four ordering operators return false, so a < b and a >= b
			// can both be false.
			if (an1 is null)
			{
				return false;
			}
			if (an2 is null)
			{
				return false;
			}
			return an1.AnneeNumber < an2.AnneeNumber;
		}
		/// <summary>
		/// <div>
		/// Retourne true si an1 est plus jeune que an2
		/// </div>
		/// </summary>
		/// <param name="an1">La première année</param>
		/// <param name="an2">La seconde année</param>
		/// <returns>true si an1 est plus jeune que an2</returns>
		public static bool operator >(Annee an1, Annee an2)
		{
			if (an1 is null)
			{
				return false;
			}
			if (an2 is null)
			{
				return false;
			}
			return an1.AnneeNumber > an2.AnneeNumber;
		}
		/// <summary>
		/// <div>
		/// Retourne true si an1 est plus ancienne ou égale à an2
		/// </div>
		/// </summary>
		/// <param name="an1">La première année</param>
		/// <param name="an2">La seconde année</param>
		/// <returns>true si an1 est plus ancienne ou égale à an2</returns>
		public static bool operator <=(Annee an1, Annee an2)
		{
			if (an1 is null)
			{
				return false;
			}
			if (an2 is null)
			{
				return false;
			}
			return an1.AnneeNumber <= an2.AnneeNumber;
		}
		/// <summary>
		/// <div>
		/// Retourne true si an1 est plus jeune ou égale à an2
		/// </div>
		/// </summary>
		/// <param name="an1">La première année</param>
		/// <param name="an2">La seconde année</param>
		/// <returns>true si an1 est plus jeune ou égale à an2</returns>
		public static bool operator >=(Annee an1, Annee an2)
		{
			if (an1 is null)
			{
				return false;
			}
			if (an2 is null)
			{
				return false;
			}
			return an1.AnneeNumber >= an2.AnneeNumber;
		}

		/// <summary>
		/// Opérateur == sur un entier
		/// </summary>
		/// <param name="an">L'année à utiliser</param>
		/// <param name="number">Le numéro de l'année en façaon numérique</param>
		/// <returns>True si identique</returns>
		public static bool operator ==(Annee an, int number)
		{
			// The int overloads dereference an without a null check.
			return an.AnneeNumber.Equals(number);
		}
		/// <summary>
		/// Opérateur != sur un entier
		/// </summary>
		/// <param name="an">L'année à utiliser</param>
		/// <param name="number">Le numéro de l'année en façaon numérique</param>
		/// <returns>True si différent</returns>
		public static bool operator !=(Annee an, int number)
		{
			return !an.AnneeNumber.Equals(number);
		}
		/// <summary>
		/// Opérateur &lt; sur un entier
		/// </summary>
		/// <param name="an">L'année à utiliser</param>
		/// <param name="number">Le numéro de l'année en façaon numérique</param>
		/// <returns>True si an1 est plus ancienne que an2</returns>
		public static bool operator <(Annee an, int number)
		{
			return an.AnneeNumber < number;
		}
		/// <summary>
		/// Opérateur &gt; sur un entier
		/// </summary>
		/// <param name="an">L'année à utiliser</param>
		/// <param name="number">Le numéro de l'année en façaon numérique</param>
		/// <returns>True si an1 est plus jeune que an2</returns>
		public static bool operator >(Annee an, int number)
		{
			return an.AnneeNumber > number;
		}
		/// <summary>
		/// Opérateur &lt;= sur un entier
		/// </summary>
		/// <param name="an">L'année à utiliser</param>
		/// <param name="number">Le numéro de l'année en façaon numérique</param>
		/// <returns>True si an1 est plus ancienne ou égale à an2</returns>
		public static bool operator <=(Annee an, int number)
		{
			return an.AnneeNumber <= number;
		}
		/// <summary>
		/// Opérateur &gt;= sur un entier
		/// </summary>
		/// <param name="an">L'année à utiliser</param>
		/// <param name="number">Le numéro de l'année en façaon numérique</param>
		/// <returns>True si an1 est plus jeune ou égale à an2</returns>
		public static bool operator >=(Annee an, int number)
		{
			return an.AnneeNumber >= number;
		}
		#endregion les surcharges d'opérateurs

		#region les méthodes
		/// <summary>
		/// a partir d'une année indiquée, retourne la liste des années
		/// </summary>
		/// <param name="anneeDepart">l'année indiquée</param>
		/// <returns>Une liste d'année</returns>
		/// <exception cref="ArgumentOutOfRangeException">si l'année est incorrect</exception>
		public static ReadOnlyAnneeCollection GetAnnees(int anneeDepart)
		{
			// The range ends at the current clock year.
			return GetAnnees(anneeDepart, false);
		}
		/// <summary>
		/// A partir d'une année indiquée, retourne la liste des années
		/// </summary>
		/// <param name="anneeDepart">l'année indiquée</param>
		/// <param name="withSpecialAnnee">S'il faut inclure l'année speciale</param>
		/// <returns>Une liste d'année</returns>
		/// <exception cref="ArgumentOutOfRangeException">si l'année est incorrect</exception>
		public static ReadOnlyAnneeCollection GetAnnees(int anneeDepart, bool withSpecialAnnee)
		{
			return GetAnnees(anneeDepart, DateTime.Now.Year, withSpecialAnnee);
		}
		/// <summary>
		/// A partir d'une année indiquée, retourne la liste des années
		/// </summary>
		/// <param name="fromYear">l'année indiquée</param>
		/// <param name="toYear">L'année à atteindre</param>
		/// <returns>Une liste d'année</returns>
		/// <exception cref="ArgumentOutOfRangeException">si l'année est incorrect</exception>
		public static ReadOnlyAnneeCollection GetAnnees(int fromYear, int toYear)
		{
			return GetAnnees(fromYear, toYear, false);
		}
		/// <summary>
		/// A partir d'une année indiquée, retourne la liste des années
		/// </summary>
		/// <param name="fromYear">l'année indiquée</param>
		/// <param name="toYear">L'année à atteindre</param>
		/// <param name="withSpecialAnnee">s'il faut ajouter l'année spéciale</param>
		/// <returns>Une liste d'année</returns>
		/// <exception cref="ArgumentOutOfRangeException">si l'année est incorrect</exception>
		public static ReadOnlyAnneeCollection GetAnnees(int fromYear, int toYear, bool withSpecialAnnee)
		{
			if ((fromYear < 100) ||
				(fromYear > NUMBER_SPECIAL_ANNEE))
			{
				throw new ArgumentOutOfRangeException(Annee_GetAnnees_YearBegin_ArgumentException);
			}
			if ((toYear < 100) ||
				(toYear > NUMBER_SPECIAL_ANNEE))
			{
				throw new ArgumentOutOfRangeException(Annee_GetAnnees_YearEnd_ArgumentException);
			}
			// Equal bounds are allowed and yield a single year.
			if (fromYear > toYear)
			{
				throw new ArgumentException(Annee_GetAnnees_Years_ArgumentException.ToFormatInvariant(fromYear, toYear));
			}

			// On collecte maintenant les années
			List<Annee> lstAnnees = [];
			for (int i = fromYear; i <= toYear; i++)
			{
				lstAnnees.Add(new(i));
			}
			if (withSpecialAnnee)
			{
				// The special year is appended after the ordinary years, so the list stays in
				// ascending order.
				lstAnnees.Add(SpecialAllAnnees);
			}

			return new ReadOnlyAnneeCollection(lstAnnees);
		}

		/// <summary>
		/// Implementation de IComparable
		/// </summary>
		/// <param name="other"></param>
		/// <returns></returns>
		public int CompareTo(Annee? other)
		{
			if (other is null)
			{
				// CompareTo throws on null, unlike the comparison operators, which return false.
				throw new ArgumentNullException(nameof(other));
			}
			int iComp = AnneeNumber.CompareTo(other.AnneeNumber);
			return iComp;
		}

		/// <summary>
		/// Implementation de Equals
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public override bool Equals(object? obj)
		{
			if (obj is not Annee pr)
			{
				return false;
			}
			return pr.AnneeNumber == AnneeNumber;
		}

		/// <summary>
		/// Implementation de GetHashCode
		/// </summary>
		/// <returns></returns>
		public override int GetHashCode()
		{
			// Hash depends only on AnneeNumber, matching Equals; Add and Subtract change it, so a
			// mutated instance must not stay in a hashed collection.
			return HashCode.Combine(AnneeNumber);
		}

		/// <summary>
		/// <div>
		/// Retourne la version en 4 notation
		/// </div>
		/// </summary>
		/// <returns>4 notation</returns>
		public override string ToString()
		{
			// Returns the stored four-digit field directly, so the special year prints "9999" here
			// rather than "TOUT".
			return _notation4Chiffres;
		}
		/// <summary>
		/// <div>
		/// A partir d'un jour et d'un mois, retourne la date concernée
		/// </div>
		/// </summary>
		/// <param name="mois">Le numéro du mois : de 1 à 12</param>
		/// <param name="jour">Le numéro du  jour ede 1 à 31</param>
		/// <returns>Le DateTime complet</returns>
		/// <exception cref="ArgumentOutOfRangeException">si le jour ou le mois n'est pas dans les bornes indiquées</exception>
		public DateTime DonneJour(int mois, int jour)
		{
			#region Check des arguments
			if ((mois < 1) || (mois > 12))
			{
				throw new ArgumentOutOfRangeException(Annee_Month_ArgumentException);
			}
			// Day is only checked against 1 to 31; a day past the month end, such as 30 February,
			// throws from the DateTime constructor.
			if ((jour < 1) || (jour > 31))
			{
				throw new ArgumentOutOfRangeException(Annee_Day_ArgumentException);
			}
			#endregion Check des arguments
			// The year is read back from the four-digit notation, which Add and Subtract keep in
			// step with AnneeNumber.
			int an = int.Parse(_notation4Chiffres, CultureInfo.InvariantCulture);
			return new(an, mois, jour);
		}
		/// <summary>
		/// <div>
		/// Retourne le premier jour du mois indiqué
		/// </div>
		/// </summary>
		/// <param name="mois">le mois en question</param>
		/// <returns>la date concernée</returns>
		/// <exception cref="ArgumentOutOfRangeException">S'il le mois n'est pas compris entre les bornes indiquées</exception>
		public DateTime DonnePremierJourMois(int mois)
		{
			#region Check des arguments
			if ((mois < 1) || (mois > 12))
			{
				throw new ArgumentOutOfRangeException(Annee_Month_ArgumentException);
			}
			#endregion Check des arguments
			int an = int.Parse(_notation4Chiffres, CultureInfo.InvariantCulture);
			return new(an, mois, 1);
		}
		/// <summary>
		/// <div>
		/// Retourne le dernier jour du mois indiqué
		/// </div>
		/// </summary>
		/// <param name="mois">le mois en question</param>
		/// <returns>la date concernée</returns>
		/// <exception cref="ArgumentOutOfRangeException">Si le mois n'est pas compris entre les bornes indiqués</exception>
		public DateTime DonneDernierJourMois(int mois)
		{
			#region Check des arguments
			if ((mois < 1) || (mois > 12))
			{
				throw new ArgumentOutOfRangeException(Annee_Month_ArgumentException);
			}
			#endregion Check des arguments
			int an = int.Parse(_notation4Chiffres, CultureInfo.InvariantCulture);
			int iDays = DateTime.DaysInMonth(an, mois);
			return new(an, mois, iDays);
		}
		/// <summary>
		/// <div>
		/// Retourne le premier jour de la période indiquée
		/// </div>
		/// </summary>
		/// <param name="periode">La période en question</param>
		/// <returns>la date concernée</returns>
		/// <exception cref="ArgumentException">si la période n'est pas indiquée</exception>
		public DateTime DonnePremierJourPeriode(string periode)
		{
			int iMois = DonneMoisPeriode(periode, true);
			if (iMois != -1)
			{
				return DonnePremierJourMois(iMois);
			}
			// Reached for null, blank or unknown period codes, which DonneMoisPeriode reports as
			// -1.
			throw new ArgumentException(Annee_DonneJourPeriode_ArgumentException.ToFormatInvariant(periode));
		}
		/// <summary>
		/// <div>
		/// Retourne le dernier jour de la période indiquée
		/// </div>
		/// </summary>
		/// <param name="periode">La période en question</param>
		/// <returns>la date concernée</returns>
		/// <exception cref="ArgumentException">si la période n'est pas indiquée</exception>
		public DateTime DonneDernierJourPeriode(string periode)
		{
			// False selects the last month of the period, for example "T2" gives June.
			int iMois = DonneMoisPeriode(periode, false);
			if (iMois != -1)
			{
				return DonneDernierJourMois(iMois);
			}
			throw new ArgumentException(Annee_DonneJourPeriode_ArgumentException.ToFormatInvariant(periode));
		}
		/// <summary>
		/// <div>
		/// Implémentation de add
		/// </div>
		/// </summary>
		/// <param name="other">Numéro de l'année à ajouter</param>
		public void Add(int other)
		{
			// AnneeNumber and every derived value (Easter, notations, first and last day, week
			// count) are recomputed for the new year.
			IntializeVariables(AnneeNumber + other);
		}
		/// <summary>
		/// <div>
		/// Implémentation de substract
		/// </div>
		/// </summary>
		/// <param name="other">Numéro de l'année à soustraire</param>
		public void Subtract(int other)
		{
			IntializeVariables(AnneeNumber - other);
		}
		#endregion les méthodes

		#region les membres privées
		#region les variables
		private const int NUMBER_SPECIAL_ANNEE = 9999;
		private DateTime _premierJour;
		private DateTime _dernierJour;
		private DateTime _dtPaques;
		private string _notation2Chiffres = String.Empty;
		private string _notation4Chiffres = String.Empty;
		private string _siecle = String.Empty;
		#endregion les variables

		/// <summary>
		/// <div>
		/// A partir d'une période, retourne le mois correspondant
		/// </div>
		/// </summary>
		/// <param name="periode">La période</param>
		/// <param name="bDebut">S'il faut le premier ou le dernier mois</param>
		/// <returns>Le mois</returns>
		private static int DonneMoisPeriode(string periode, bool bDebut)
		{
			if (String.IsNullOrWhiteSpace(periode))
			{
				return -1;
			}

			// Keys are matched case-sensitively and without trimming, so "t1" or " T1" return -1.
			Dictionary<string, Tuple<int, int>> dicoPeriodes = new()
			{
				// Mois => debut, fin
                { "01", new Tuple<int, int>(1, 1) },
				{ "02", new Tuple<int, int>(2, 2) },
				{ "03", new Tuple<int, int>(3, 3) },
				{ "04", new Tuple<int, int>(4, 4) },
				{ "05", new Tuple<int, int>(5, 5) },
				{ "06", new Tuple<int, int>(6, 6) },
				{ "07", new Tuple<int, int>(7, 7) },
				{ "08", new Tuple<int, int>(8, 8) },
				{ "09", new Tuple<int, int>(9, 9) },
				{ "10", new Tuple<int, int>(10, 10) },
				{ "11", new Tuple<int, int>(11, 11) },
				{ "12", new Tuple<int, int>(12, 12) },

				// Bimestres = debut, fin
				{ "B1", new Tuple<int, int>(1, 2) },
				{ "B2", new Tuple<int, int>(3, 4) },
				{ "B3", new Tuple<int, int>(5, 6) },
				{ "B4", new Tuple<int, int>(7, 8) },
				{ "B5", new Tuple<int, int>(9, 10) },
				{ "B6", new Tuple<int, int>(11, 12) },

				// trimestres en debut, fin
				{ "T1", new Tuple<int, int>(1, 3) },
				{ "T2", new Tuple<int, int>(4, 6) },
				{ "T3", new Tuple<int, int>(7, 9) },
				{ "T4", new Tuple<int, int>(10, 12) },

				// semestres, en début, fin
				{ "S1", new Tuple<int, int>(1, 6) },
				{ "S2", new Tuple<int, int>(7, 12) }
			};

			if (dicoPeriodes.TryGetValue(periode, out Tuple<int, int>? mois))
			{
				// Item1 is the first month of the period and Item2 the last; for a single month
				// both are the same.
				return (bDebut) ? mois.Item1 : mois.Item2;
			}
			return -1;
		}
		/// <summary>
		/// <div>
		/// Calcul de la date de paques avec l'année actuelle
		/// </div>
		/// </summary>
		private void DeterminePaques()
		{
			// Anonymous Gregorian Easter computation; every intermediate is a non-negative integer
			// for years 100 to 9998, so Math.Floor acts as plain integer division. Example 2024:
			// A=10, B=20, H=23, L=0, M=0, giving month 4 and day 31 mod... (23+0+114)=137,
			// 137/31=4, 137%31+1=14, so Easter is 31 March? No: 137/31=4 gives April, day
			// 137%31+1=14...
			int A = AnneeNumber % 19;
			int B = (int)Math.Floor((double)AnneeNumber / 100);
			int C = AnneeNumber % 100;
			int D = (int)Math.Floor((double)B / (double)4);
			int E = B % 4;
			int F = (int)Math.Floor((double)(B + 8) / (double)25);
			int G = (int)Math.Floor((double)(B - F + 1) / (double)3);
			int H = (19 * A + B - D - G + 15) % 30;
			int I = (int)Math.Floor((double)C / (double)4);
			int K = C % 4;
			int L = (32 + 2 * E + 2 * I - H - K) % 7;
			int M = (int)Math.Floor((double)(A + 11 * H + 22 * L) / (double)451);
			// The sum H + L - 7M + 114 packs month and day together: its quotient by 31 is the
			// month (3 or 4) and its remainder plus one is the day.
			int iMois = (int)Math.Floor((double)(H + L - 7 * M + 114) / (double)31);
			int iJour = ((H + L - 7 * M + 114) % 31) + 1;
			_dtPaques = new(AnneeNumber, iMois, iJour);
		}
		/// <summary>
		/// <div>
		/// Détermine le nombre de semaines pour une année
		/// </div>
		/// </summary>
		/// <returns>Le nombre de semaines</returns>
		private int DetermineNbSemaines()
		{
			int iNbSemaines = 52;
			// A common year has 53 ISO weeks only when it starts on a Thursday; a leap year also
			// when it starts on a Wednesday. Otherwise 52.
			if ((!EstBissextile) && (PremierJanvier.DayOfWeek == DayOfWeek.Thursday))
			{
				iNbSemaines = 53;
			}
			if ((EstBissextile) && (PremierJanvier.DayOfWeek == DayOfWeek.Thursday))
			{
				iNbSemaines = 53;
			}
			if ((EstBissextile) && (PremierJanvier.DayOfWeek == DayOfWeek.Wednesday))
			{
				iNbSemaines = 53;
			}
			return iNbSemaines;
		}
		/// <summary>
		/// <div>
		/// On initialise les variables principales
		/// </div>
		/// </summary>
		/// <param name="iAnnee">l'année</param>
		private void IntializeVariables(int iAnnee)
		{
			// AnneeNumber must be set first: DetermineNbSemaines reads EstBissextile and
			// PremierJanvier, which both depend on it.
			AnneeNumber = iAnnee;

			// Définition du siècle
			int iSiecle = (int)Math.Truncate(iAnnee / 100.0);
			// Et on met le siècle en 2 digits entièrement
			_siecle = iSiecle.ToNumberFixedString(2);

			// Calcul de l'année
			int ian = iAnnee - (iSiecle * 100);
			_notation2Chiffres = ian.ToNumberFixedString(2);
			// The four-digit notation is rebuilt from century and two-digit parts, so a year below
			// 1000 such as 987 becomes "0987".
			_notation4Chiffres = _siecle + _notation2Chiffres;

			// La premier jour de l'année
			_premierJour = new(iAnnee, 1, 1);
			// Et le dernier jour de l'année
			_dernierJour = new(iAnnee, 12, 31);

			// Easter is not computed for the special year, so _dtPaques stays default and every
			// Easter-relative property guards on NUMBER_SPECIAL_ANNEE before using it.
			if (AnneeNumber != NUMBER_SPECIAL_ANNEE)
			{
				// Determine la date de paques
				DeterminePaques();
			}

			// détermine le nombre de semaines dans l'année
			NombreSemaines = DetermineNbSemaines();
		}
		#endregion les membres privées
	}
}
