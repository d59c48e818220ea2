using System;
using System.Globalization;
using System.Text;


/// <summary>
/// Gestion des codes barres 128
/// </summary>
namespace GallaTor.Common;

/// <summary>
/// Méthodes utilitaires autour des codes barres 128
/// </summary>
public static class CodeBarre
	{
	// Caractère de démarrage en table B
	private const int DebutTableB = 209;

	// Caractère de démarrage en table C
	private const int DebutTableC = 210;

	// Caractère de passage en table C
	private const int PassageTableC = 204;

	// Caractère de passage en table B
	private const int TableB = 205;

	// Caractère de fin
	private const int TableStop = 211;


	/// <summary>
	/// Construit une chaine de caractères au format code barre 128 (police Code-128 par exemple)
	/// </summary>
	/// <param name="chaine">La chaine à transformer en code barre 128 (caractères ASCII 32 à 126)</param>
	/// <returns>La chaine au format code barre 128</returns>
	/// <exception cref="ArgumentNullException">Levée si la chaine à convertir est nulle, vide ou composée d'espaces</exception>
	/// <exception cref="InvalidCodeBarreStringException">Levée si la chaine contient des caractères non autorisés ou non gérés</exception>
	public static string ChaineVersCodeBarre128 (string chaine)
		{
		// Vérification des paramètres
		if (string.IsNullOrWhiteSpace(chaine))
			throw new ArgumentNullException(nameof(chaine));

		// Le jeu de caractères gérés c'est de 32 à 126
		int nbAscii = CheckValidAsciiString(chaine);
		// -1 means every character is in the range 32 to 126. Any other value is the first code
		// point that is out of range.
		if (nbAscii >= 0)
			throw new InvalidCodeBarreStringException(chaine, char.ConvertFromUtf32(nbAscii));

		// Construction du code barre 128
		StringBuilder sb = new();

		// Etat de la gestion de la chaine : table B par défaut / table C si on détecte 4/6 caractères numériques
		TableMode mode = TableMode.B;
		// Positions are 1-based; every Substring call subtracts 1.
		int posInString = 1;

		while (posInString <= chaine.Length)
			{
			if (mode == TableMode.B)
				{
				// Test de la présence éventuelle de 4 ou 6 caractères consécutifs en fonction de la position
				int digitToCheck = DigitToCheckForTableC(posInString, chaine.Length);

				// Les digitToCheck suivants sont-ils numériques ?
				if (TestEstNumerique(chaine, posInString, digitToCheck))
					{
					// On passe en mode C
					sb.Append(posInString == 1 ? char.ConvertFromUtf32(DebutTableC) : char.ConvertFromUtf32(PassageTableC));
					// The block below runs in the same pass, so the first digit pair is written
					// right after the switch character.
					mode = TableMode.C;
					}
				else if (posInString == 1)
					sb.Append(char.ConvertFromUtf32(DebutTableB));
				}

			if (mode == TableMode.C)
				{
				// Ajout en mode C de 2 chiffres numériques
				if (TestEstNumerique(chaine, posInString, 2))
					{
					// Converti les deux chiffres
					int code = int.Parse(chaine.Substring(posInString - 1, 2), CultureInfo.InvariantCulture);

					// Ajoute la valeur correspondante dans le tableau asci
					code += code < 95 ? 32 : 105; // Décalage dans la table asci
					// A pair "00" to "94" maps to 32 to 126. A pair "95" to "99" maps to 200 to
					// 204. For example, "12" becomes 44.
					sb.Append(char.ConvertFromUtf32(code));
					posInString += 2;
					}
				else
					{
					// Passage en mode B
					sb.Append(char.ConvertFromUtf32(TableB));
					mode = TableMode.B;
					}
				}

			// If table C was just left, this writes the character that blocked it, in the same
			// pass.
			if (mode == TableMode.B)
				{
				// Ajout des caractères de la chaine dans la table B
				sb.Append(chaine.AsSpan(posInString - 1, 1));
				posInString++;
				}
			}

		// Calcul du checksum
		int cs = CalculateCheckSum(sb.ToString());

		// Ajout du checksum
		cs += cs < 95 ? 32 : 105; // Décalage dans la table asci
		sb.Append(char.ConvertFromUtf32(cs));

		// Ajout du STOP
		sb.Append(char.ConvertFromUtf32(TableStop));

		return sb.ToString();
		}


	/// <summary>
	/// Calcul du checksum
	/// </summary>
	/// <param name="chaine">Chaine utilisée pour le calcul</param>
	/// <returns>Le checksum de la chaine</returns>
	private static int CalculateCheckSum (string chaine)
		{
		int result = 0;

		for (int i = 0; i < chaine.Length; i++)
			{
			int encoding = char.ConvertToUtf32(chaine, i);

			if (encoding < 127)
				encoding -= 32;
			else
				encoding -= 105;

			if (i == 0)
				result = encoding;
			// The first character has weight 1 (it is set, then i is 0); the others have weight i.
			// Example: for start 210, the value is 105 and the result is 105 % 103 = 2.
			result = (result + i * encoding) % 103;
			}

		return result;
		}


	/// <summary>
	/// Vérfication de la validité de la chaine (caractères non gérés)
	/// </summary>
	/// <param name="chaine">Chaine à vérifier</param>
	/// <returns>Le nombre ascii du premier caractère non valide ou -1 si tout est OK
	/// </returns>
	private static int CheckValidAsciiString (string chaine)
		{
		for (int i = 0; i < chaine.Length; i++)
			{
			// Récupérer le code utf32 du caractere
			int o32 = char.ConvertToUtf32(chaine, i);

			// Vérifier que la chaine ne contient que des caractères gérés
			if (o32 < 32)
				return o32;
			if (o32 > 126)
				return o32;
			}

		return -1;
		}


	/// <summary>
	/// Calcul en fonction de la position dans la chaine le nombre de caractères consécutifs à tester
	/// </summary>
	/// <param name="iPos">Position courante dans la chaine (à partir de 1)</param>
	/// <param name="stringLen">Longueur de la chaine</param>
	/// <returns>Le nombre de caractères consécutifs à tester</returns>
	private static int DigitToCheckForTableC (int iPos, int stringLen)
		{
		// Si c'est le premier caractère et que les digitToCheck suivants sont numériques (table C)
		if (iPos == 1)
			return 4;

		// Si c'est le dernier caractère et que les digitToCheck précédents sont numériques (table C)
		if (iPos + 3 == stringLen)
			return 4;

		return 6;
		}


	/// <summary>
	/// Doit on passer en table C ? (4/6 numériques)
	/// </summary>
	/// <param name="chaine">Chaine à tester</param>
	/// <param name="posDeb">Indice de début de vérification dans la chaine</param>
	/// <param name="nbCar">Nombre de caractères consécutifs à tester</param>
	/// <returns>True s'il faut passer en table C, False sinon</returns>
	private static bool TestEstNumerique (string chaine, int posDeb, int nbCar)
		{
		// Index de tranvail
		int i = posDeb - 1;

		// Tester sur nbCar consécutifs
		int imax;
		// Returns false when fewer than nbCar characters remain, so table C is never entered for a
		// short tail.
		if (i + nbCar - 1 < chaine.Length)
			imax = i + nbCar - 1;
		else
			return false;

		while (i <= imax)
			{
			// Vérifier s'il est numérique
			if (!char.IsDigit(chaine[i]))
				return false;
			else
				i++;
			}

		return true;
		}


	private enum TableMode
		{
		A,
		B,
		C
		}
	}
