using System;
using System.Globalization;
using System.Text;
using GallaTor.Extensions;


/// <summary>
/// Gestion des opérations financières
/// </summary>
namespace GallaTor.Common;

/// <summary>
/// Méthodes utilitaires pour la gestion des opérations financières
/// </summary>
public static class FinanceHelper
	{
	/// <summary>
	/// Vérifier la validité d'un RIB français
	/// </summary>
	/// <param name="numBanque">Numéro de banque</param>
	/// <param name="numGuichet">Numéro de guichet</param>
	/// <param name="numCompte">Numéro de compte</param>
	/// <param name="cle">Clé</param>
	/// <returns>True si le RIB est valide, false sinon</returns>
	/// <exception cref="ArgumentNullException">Le numéro de banque n'est pas renseigné</exception>
	/// <exception cref="ArgumentNullException">Le numéro de guichet n'est pas renseigné</exception>
	/// <exception cref="ArgumentNullException">Le numéro de compte n'est pas renseigné</exception>
	/// <exception cref="ArgumentNullException">La clé n'est pas renseignée</exception>
	/// <exception cref="InvalidRibException">Le numéro de banque est invalide</exception>
	/// <exception cref="InvalidRibException">Le numéro de guichet est invalide</exception>
	/// <exception cref="InvalidRibException">Le numéro de compte est invalide</exception>
	/// <exception cref="InvalidRibException">La clé est invalide</exception>
	public static bool CheckRib (string numBanque, string numGuichet, string numCompte, string cle)
		{
		// Vérification de la validité des paramètres
		ControlRibData(numBanque, numGuichet, numCompte, cle);

		// Transformation des lettres du compte en chiffres.
		string vRib = (numBanque + numGuichet + numCompte + cle).ToUpper(CultureInfo.InvariantCulture);

		// Il n'y a pas de vraies règles au sujet de la conversion
		// des caract. alphab. lors du calcul de la clé RIB
		// mais les deux variantes 1 et 2 sont répandues.
		// Remplacer chaque lettre majuscule par un entier (variante n°1)
		vRib = vRib.Replace("A", "1");
		// The mapping restarts at J=1 and again at S=2 (S, not R, is 2). Example: "AJS" becomes
		// "112".
		vRib = vRib.Replace("B", "2");
		vRib = vRib.Replace("C", "3");
		vRib = vRib.Replace("D", "4");
		vRib = vRib.Replace("E", "5");
		vRib = vRib.Replace("F", "6");
		vRib = vRib.Replace("G", "7");
		vRib = vRib.Replace("H", "8");
		vRib = vRib.Replace("I", "9");
		vRib = vRib.Replace("J", "1");
		vRib = vRib.Replace("K", "2");
		vRib = vRib.Replace("L", "3");
		vRib = vRib.Replace("M", "4");
		vRib = vRib.Replace("N", "5");
		vRib = vRib.Replace("O", "6");
		vRib = vRib.Replace("P", "7");
		vRib = vRib.Replace("Q", "8");
		vRib = vRib.Replace("R", "9");
		vRib = vRib.Replace("S", "2");
		vRib = vRib.Replace("T", "3");
		vRib = vRib.Replace("U", "4");
		vRib = vRib.Replace("V", "5");
		vRib = vRib.Replace("W", "6");
		vRib = vRib.Replace("X", "7");
		vRib = vRib.Replace("Y", "8");
		vRib = vRib.Replace("Z", "9");

		// Convertir les chaines en entier
		int numBanqueInt = int.Parse(vRib[..5], CultureInfo.InvariantCulture);
		int numGuichetInt = int.Parse(vRib.Substring(5, 5), CultureInfo.InvariantCulture);
		int numCompteInt = int.Parse(vRib.Substring(10, 6), CultureInfo.InvariantCulture);
		int numRibCompte1Int = int.Parse(vRib.Substring(16, 5), CultureInfo.InvariantCulture);
		int cleInt = int.Parse(vRib.Substring(21, 2), CultureInfo.InvariantCulture);

		// Calculer la clé RIB
		int retValue = 97 - (((89 * numBanqueInt) + (15 * numGuichetInt) + (76 * numCompteInt) + (3 * numRibCompte1Int)) % 97);

		// Le sens du "test" varie selon les documentations (la proc. recommandée la banque de France !!)
		return retValue == cleInt;
		}


	/// <summary>
	/// Calcule et renvoi la clé IBAN pour une clé RIB française donnée
	/// </summary>
	/// <param name="numBanque">Numéro de banque</param>
	/// <param name="numGuichet">Numéro de guichet</param>
	/// <param name="numCompte">Numéro de compte</param>
	/// <param name="cle">Clé</param>
	/// <returns>La clé IBAN correspondante</returns>
	/// <exception cref="InvalidRibException">Le RIB France transmis est invalide</exception>
	public static string ConvertirRibVersIban (string numBanque, string numGuichet, string numCompte, string cle)
		{
		// Vérification validité du RIB d'entrée
		if (!CheckRib(numBanque, numGuichet, numCompte, cle))
			throw new InvalidRibException(numBanque, numGuichet, numCompte, cle, "Le RIB n'est pas valide");

		// Le début de l'algorithme consiste à remplacer chaque caractère du rib d'origine par le nombre correspondant (si numérique, valeur décimale, si alphabétique, position + 9 dans l'alphabet)
		string str = numBanque + numGuichet + numCompte + cle + "FR00";
		StringBuilder sb = new();

		// Letters become their alphabet position + 9 (A=10, Z=35). This includes the appended
		// "FR00", which becomes 152700.
		foreach (char c in str.ToUpperInvariant().ToCharArray())
			if (char.IsNumber(c))
				sb.Append(c);
			else
				{
				int x = char.ConvertToUtf32(c.ToString(), 0);
				sb.Append((x - 55).ToNumberString());
				}

		// On effectue un modulo 97 (l'opérateur % ne fonctionne pas dans ce cas, il faut utiliser une fonction spéciale
		string result = (98 - sb.ToString().ToModulo(97)).ToNumberString();

		// on complete, si besoin, la clé IBAN (doit faire 2 caractères)
		if (result.Length == 1)
			result = "0" + result;

		// concatener
		return "FR" + result + numBanque + numGuichet + numCompte + cle;
		}


	/// <summary>
	/// Contrôles et vérifications sur les données du RIB
	/// </summary>
	/// <param name="numBanque">Numéro de banque</param>
	/// <param name="numGuichet">Numéro de guichet</param>
	/// <param name="numCompte">Numéro de compte</param>
	/// <param name="cle">Clé</param>
	/// <exception cref="ArgumentNullException">Le numéro de banque n'est pas renseigné</exception>
	/// <exception cref="ArgumentNullException">Le numéro de guichet n'est pas renseigné</exception>
	/// <exception cref="ArgumentNullException">Le numéro de compte n'est pas renseigné</exception>
	/// <exception cref="ArgumentNullException">La clé n'est pas renseignée</exception>
	/// <exception cref="InvalidRibException">Le numéro de banque est invalide</exception>
	/// <exception cref="InvalidRibException">Le numéro de guichet est invalide</exception>
	/// <exception cref="InvalidRibException">Le numéro de compte est invalide</exception>
	/// <exception cref="InvalidRibException">La clé est invalide</exception>
	private static void ControlRibData (string numBanque, string numGuichet, string numCompte, string cle)
		{
		// Vérifier que les infos ne sont pas nulles
		if (string.IsNullOrWhiteSpace(numBanque))
			throw new ArgumentNullException(nameof(numBanque));
		// The null and blank checks all run before the length checks, so blank input gives
		// ArgumentNullException and never InvalidRibException.
		if (string.IsNullOrWhiteSpace(numGuichet))
			throw new ArgumentNullException(nameof(numGuichet));
		if (string.IsNullOrWhiteSpace(numCompte))
			throw new ArgumentNullException(nameof(numCompte));
		if (string.IsNullOrWhiteSpace(cle))
			throw new ArgumentNullException(nameof(cle));

		// Vérifier les longueurs
		if (numBanque.Length != 5)
			throw new InvalidRibException(numBanque, numGuichet, numCompte, cle, CB_Common.FinanceHelper_ControlRibData_BadNumBanque);
		if (numGuichet.Length != 5)
			throw new InvalidRibException(numBanque, numGuichet, numCompte, cle, CB_Common.FinanceHelper_ControlRibData_BadNumGuichet);
		if (numCompte.Length != 11)
			throw new InvalidRibException(numBanque, numGuichet, numCompte, cle, CB_Common.FinanceHelper_ControlRibData_BadNumCompte);
		if (cle.Length != 2)
			throw new InvalidRibException(numBanque, numGuichet, numCompte, cle, CB_Common.FinanceHelper_ControlRibData_BadCle);
		}
	}
