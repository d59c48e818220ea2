using System.Globalization;
using System.Text;
using System.Text.RegularExpressions;

using GallaTor.Objets.References;

namespace GallaTor.Extensions
{
  /// <summary>
  /// Propose des méthodes pour les <see cref="string"/>.
  /// </summary>
  public static class StringExtensions
  {
    /// <summary>
    /// Convertit la chaine de caractères en int.
    /// </summary>
    /// <param name="sText">Chaine à convertir.</param>
    /// <returns>Entier correspondant à la valeur convertie.</returns>
    public static int ToInt(this string sText)
    {
      if (sText == null)
      {
        throw new ArgumentNullException(nameof(sText));
      }
      // Parsing uses the current culture and throws an InvalidCastException rather than returning
      // a default.
      if (int.TryParse(sText, out int iResult))
      {
        return iResult;
      }
      else
      {
        throw new InvalidCastException(CB_Extensions.ToInt_InvalidCastException.ToFormatInvariant(nameof(sText), sText));
      }
    }

    /// <summary>
    /// Convertit la chaine de caractères en DateTime.
    /// </summary>
    /// <param name="sText">Chaine à convertir.</param>
    /// <param name="culture">Version de culture du système utilisé pour la conversion.</param>
    /// <returns>DateTime correspondant à la valeur convertie.</returns>
    public static DateTime ToDateTime(this string sText, CultureInfo culture)
    {
      if (sText == null)
      {
        throw new ArgumentNullException(nameof(sText));
      }
      if (DateTime.TryParse(sText, culture, DateTimeStyles.None, out DateTime dtResult))
      {
        return dtResult;
      }
      else
      {
        throw new InvalidCastException(CB_Extensions.ToDateTime_InvalidCastException.ToFormatInvariant(nameof(sText), sText));
      }
    }

    /// <summary>
    /// Convertit la chaine en Title Case.
    /// </summary>
    /// <param name="sText">Chaine à convertir.</param>
    public static string ToTitleCase(this string sText)
    {
      if (sText == null)
      {
        throw new ArgumentNullException(nameof(sText));
      }
      TextInfo textInfo = CultureInfo.CurrentCulture.TextInfo;
      // Lowercasing first makes all-capital words get title case too, since TextInfo.ToTitleCase
      // leaves all-capital words unchanged.
      return textInfo.ToTitleCase(sText.ToLower(CultureInfo.CurrentCulture));
    }

    public static string ToFormat(this string format, params object[] args)
    {
      return format.ToFormat(CultureInfo.CurrentCulture, args);
    }

    /// <summary>
    /// Formatte la chaine fournie en entrée en fonction de la culture souhaitée.
    /// </summary>
    /// <param name="format">Chaine de décodage du format.</param>
    /// <param name="cult">Culture à utiliser pour le formattage.</param>
    /// <param name="args">Paramètres à insérer dans le format indiqué.</param>
    /// <returns>Nouvelle chaine de caractères formattés.</returns>
    public static string ToFormat(this string format, CultureInfo cult, params object[] args)
    {
      string result = string.Format(cult, format, args);
      // Turns the literal two-character sequences \n and \t from resource strings into a real
      // newline and tab after formatting.
      result = result.Replace(@"\n", Environment.NewLine);
      result = result.Replace(@"\t", char.ConvertFromUtf32(9));
      return result;
    }

    /// <summary>
    /// Formatte la chaine fournie en entrée en fonction de la culture invariante.
    /// </summary>
    /// <param name="format">Chaine de décodage du format.</param>
    /// <param name="args">Paramètres à insérer dans le format indiqué.</param>
    /// <returns>Nouvelle chaine de caractères formattés.</returns>
    public static string ToFormatInvariant(this string format, params object[] args)
    {
      string result = string.Format(CultureInfo.InvariantCulture, format, args);
      result = result.Replace(@"\n", Environment.NewLine);
      result = result.Replace(@"\t", char.ConvertFromUtf32(9));
      return result;
    }

    /// <summary>
    /// Retourne la chaine correspondant à la gauche de la chaine de caractères existante, sans faire de Trim.
    /// </summary>
    /// <param name="s">Chaine source.</param>
    /// <param name="nbCar">Nombre de caractères à couper.</param>
    /// <returns>Nouvelle chaine tronquée ou égale à la source si elle est plus courte.</returns>
    public static string Left(this string s, int nbCar)
    {
      return Left(s, nbCar, false);
    }

    /// <summary>
    /// Retourne la chaine correspondant à la gauche de la chaine de caractères existante.
    /// </summary>
    /// <param name="s">Chaine source.</param>
    /// <param name="nbCar">Nombre de caractères à couper.</param>
    /// <param name="trimFirst">Nettoyage de la chaine d’origine avant la conversion.</param>
    /// <returns>Nouvelle chaine tronquée ou égale à la source si elle est plus courte.</returns>
    public static string Left(this string s, int nbCar, bool trimFirst)
    {
      if (string.IsNullOrEmpty(s))
      {
        throw new ArgumentNullException(nameof(s));
      }
      if (trimFirst)
      {
        s = s.Trim();
      }
      // This check comes before the nbCar check, so a non-positive count on a string no longer
      // than it is never rejected when nbCar is at least the length.
      if (nbCar >= s.Length)
      {
        return s;
      }
      else if (nbCar <= 0)
      {
        throw new ArgumentException(CB_Extensions.LeftRight_ArgumentException, nameof(nbCar));
      }
      else
      {
        return s.Substring(0, nbCar);
      }
    }

    /// <summary>
    /// Retourne la chaine correspondant à la droite de la chaine de caractères existante, sans faire de Trim.
    /// </summary>
    /// <param name="s">Chaine source.</param>
    /// <param name="nbCar">Nombre de caractères à couper.</param>
    /// <returns>Chaine tronquée ou égale à la source si elle est plus courte.</returns>
    public static string Right(this string s, int nbCar)
    {
      return Right(s, nbCar, false);
    }

    /// <summary>
    /// Retourne la chaine correspondant à la droite de la chaine de caractères existante.
    /// </summary>
    /// <param name="s">Chaine source.</param>
    /// <param name="nbCar">Nombre de caractères à couper.</param>
    /// <param name="trimFirst">Nettoyage de la chaine d’origine avant la conversion.</param>
    /// <returns>Chaine tronquée ou égale à la source si elle est plus courte.</returns>
    public static string Right(this string s, int nbCar, bool trimFirst)
    {
      if (string.IsNullOrEmpty(s))
      {
        throw new ArgumentNullException(nameof(s));
      }
      if (trimFirst)
      {
        s = s.Trim();
      }
      if (nbCar >= s.Length)
      {
        return s;
      }
      else if (nbCar <= 0)
      {
        throw new ArgumentException(CB_Extensions.LeftRight_ArgumentException, nameof(nbCar));
      }
      else
      {
        return s[^nbCar..];
      }
    }

    /// <summary>
    /// Limite le nombre de caractères d'une chaine.
    /// Si la chaine est vide, une nouvelle est initialisée.
    /// Si la chaine est inférieure à la limite, des caractères seront ajoutés à droite, si nécessaire.
    /// </summary>
    /// <param name="sText">Chaine à limiter.</param>
    /// <param name="nbCar">Nombre de caractères souhaités pour la chaine finale.</param>
    /// <param name="fillCaracter">Caractère de remplissage, s’il y a lieu.</param>
    public static string ToLimitedString(this string sText, int nbCar, char fillCaracter)
    {
      // Null and empty input both become the empty string, which is then padded to the full width.
      if (string.IsNullOrEmpty(sText))
      {
        sText = string.Empty;
      }
      string sNew = sText.Trim();
      if (sNew.Length <= nbCar)
      {
        // Example: "ab" with 5 and '0' gives "ab000"; longer input is cut, never padded.
        return sNew.PadRight(nbCar, fillCaracter);
      }
      else
      {
        return sNew.Substring(0, nbCar);
      }
    }

    /// <summary>
    /// Permet de calculer le système de contrôle en modulo.
    /// Ne fonctionne qu'avec des chaines de valeurs entières.
    /// </summary>
    /// <param name="sText">Chaine numérique pour laquelle il faut calculer le système de contrôle.</param>
    /// <param name="modulo">Modulo à prendre en compte pour le calcul.</param>
    /// <returns>Valeur du control en modulo de la chaine numérique.</returns>
    public static int ToModulo(this string sText, int modulo)
    {
      if (sText == null)
      {
        throw new ArgumentNullException(nameof(sText));
      }
      // Every character must be a digit; any other character, including inner spaces, throws.
      Queue<char> charQueue = new Queue<char>();
      foreach (char c in sText.Trim().ToCharArray())
      {
        if (char.IsNumber(c))
        {
          charQueue.Enqueue(c);
        }
        else
        {
          throw new OverflowException(CB_Extensions.ToModulo_OverflowException.ToFormatInvariant(sText, modulo));
        }
      }
      StringBuilder builder = new StringBuilder();
      int iResult = 0;
      // Reduces the number in chunks of at most 9 digits so each chunk fits an int. After each
      // chunk, the remainder so far is prefixed to the next digits.
      while (charQueue.Count > 0)
      {
        builder.Append(charQueue.Dequeue());
        // Example: "1234567890" mod 97 takes "123456789" mod 97 = 39, then parses "390" mod 97 =
        // 2.
        if (builder.Length == 9 || (charQueue.Count == 0))
        {
          string sValue = builder.ToString();
          iResult = int.Parse(sValue, CultureInfo.InvariantCulture) % modulo;
          if (charQueue.Count == 0)
          {
            break;
          }
          sValue = iResult.ToNumberInvariantString();
          builder.Clear();
          builder.Append(sValue);
        }
      }
      return iResult;
    }

    /// <summary>
    /// Convertie une string en sa représentation hexadécimale.
    /// </summary>
    /// <param name="sText">Chaine à convertir.</param>
    public static string ToHexString(this string sText)
    {
      // The byte output depends on Encoding.Default. Bytes are joined by dashes, e.g. "41-42".
      byte[] strBytes = Encoding.Default.GetBytes(sText);
      return BitConverter.ToString(strBytes);
    }

    /// <summary>
    /// Retourne la chaine de caractères sans les retours à la ligne.
    /// </summary>
    /// <param name="sText">Chaine à nettoyer.</param>
    public static string ToPrintString(this string sText)
    {
      if (sText != null)
      {
        // Removes only line feeds, so carriage returns from CRLF text remain.
        return sText.Replace(char.ConvertFromUtf32(10), string.Empty);
      }
      else
      {
        throw new ArgumentNullException(nameof(sText));
      }
    }

    /// <summary>
    /// Etend la méthode string pour qu’elle puisse retourner une expression régulière (<see cref="Regex"/>) à partir
    ///  de la chaine.
    /// </summary>
    /// <param name="sText">Chaine contenant la chaine (ex : "*.txt")</param>
    public static Regex FilePatternToRegex(this string sText)
    {
      if (sText != null)
      {
        return Convert(sText);
      }
      else
      {
        throw new ArgumentNullException(nameof(sText));
      }
    }

    /// <summary>
    /// Retourne un dictionnaire contenant les données passées en argument dans la connection string.
    /// </summary>
    /// <param name="sCnxString">Pour l’analyse.</param>
    public static Dictionary<string, string> ParseConnectionString(this string sCnxString)
    {
      if (sCnxString == null)
      {
        throw new ArgumentNullException(nameof(sCnxString));
      }
      Dictionary<string, string> result = new Dictionary<string, string>();
      // Entries are split on ';' and then on '='. Everything after the first '=' is rejoined, so
      // values may contain '='.
      string[] parameters = sCnxString.Split(char.Parse(";"));
      foreach (string parameter in parameters)
      {
        string[] parameterPair = parameter.Split(char.Parse("="));
        if (parameterPair.Length == 2)
        {
          // A duplicate key throws from Dictionary.Add. An entry without '=', such as a trailing
          // ';' producing an empty entry, is added with an empty value, so two of them also throw.
          result.Add(parameterPair[0], parameterPair[1]);
        }
        else
        {
          StringBuilder sbValues = new StringBuilder();
          int iMax = parameterPair.Length - 1;
          for (int i = 1; i <= iMax; i++)
          {
            if (i == 1)
            {
              sbValues.Append(parameterPair[i]);
            }
            else
            {
              sbValues.Append("=" + parameterPair[i]);
            }
          }
          result.Add(parameterPair[0], sbValues.ToString());
        }
      }
      return result;
    }

    /// <summary>
    /// Sépare le texte en une collection de texte, suivant la valeur de Environment.NewLine.
    /// </summary>
    public static string[] SplitByNewLine(this string sString)
    {
      if (!string.IsNullOrEmpty(sString))
      {
        // Only exact Environment.NewLine sequences split; a lone "\n" on Windows stays inside a
        // line.
        return sString.Split(new string[] { Environment.NewLine }, StringSplitOptions.None);
      }
      else
      {
        throw new ArgumentNullException(nameof(sString));
      }
    }

    /// <summary>
    /// Compte le nombre d'occurences de caractères dans la chaîne fournie.
    /// </summary>
    /// <param name="sString">Chaîne de caractères dans laquelle effectuer la recherche.</param>
    /// <param name="cToCount">Caractère à compter.</param>
    /// <returns>Nombre d'occurences trouvées.</returns>
    public static int NombreOccurences(this string sString, char cToCount)
    {
      int iSpaces = 0;
      foreach (char c in sString)
      {
        if (c == cToCount)
        {
          iSpaces++;
        }
      }
      return iSpaces;
    }

    /// <summary>
    /// Retire tous les espaces multiples de la chaîne fournie.
    /// </summary>
    /// <param name="sString">Chaîne de caractères à nettoyer.</param>
    /// <returns>Chaîne de caractère nettoyée.</returns>
    public static string RemoveMultipleWhitespaces(this string sString)
    {
      if (!string.IsNullOrEmpty(sString))
      {
        // Collapses runs of spaces and tabs but keeps line breaks, because the pattern excludes \r
        // and \n.
        return s_WhitespaceOnly.Replace(sString.Trim(), " ").Trim();
      }
      else
      {
        return sString;
      }
    }

    /// <summary>
    /// Remplace tous les espaces multiples de la chaîne fournie avec le nombre indiqué.
    /// </summary>
    /// <param name="sString">Chaîne de caractères à nettoyer.</param>
    /// <param name="resultingSpaces">Nombre de caractères espace à laisser dans le résultat.</param>
    /// <param name="minMultipleSpaces">Nombre minimum d'espaces définissant un multiple (ex : 2 pour trois espaces).</param>
    /// <returns>Chaîne de caractère nettoyée.</returns>
    public static string ReplaceMultipleWhitespaces(this string sString, int resultingSpaces, int minMultipleSpaces)
    {
      return sString.ReplaceMultipleWhitespaces(resultingSpaces, minMultipleSpaces, -1);
    }

    /// <summary>
    /// Remplace tous les espaces multiples de la chaîne fournie avec le nombre indiqué.
    /// </summary>
    /// <param name="sString">Chaîne de caractères à nettoyer.</param>
    /// <param name="resultingSpaces">Nombre de caractères espace à laisser dans le résultat.</param>
    /// <param name="minMultipleSpaces">Nombre minimum d'espaces définissant un multiple (ex : 2 pour trois espaces).</param>
    /// <param name="maxMultipleSpaces">Afin de limiter l'analyse. -1 pour aucune limite.</param>
    /// <returns>Chaîne de caractère nettoyée.</returns>
    public static string ReplaceMultipleWhitespaces(this string sString, int resultingSpaces, int minMultipleSpaces, int maxMultipleSpaces)
    {
      // A maximum of 0 or -1 means no upper bound, so the check only applies to a positive
      // maximum.
      if (maxMultipleSpaces > 0 & maxMultipleSpaces < minMultipleSpaces)
      {
        throw new ArgumentException($"Le nombre maximum d\'espaces ({maxMultipleSpaces}) ne peut être inférieur au nombre minimum d\'espaces ({minMultipleSpaces}).");
      }
      if (string.IsNullOrEmpty(sString))
      {
        return sString;
      }
      Regex regMulti;
      if (maxMultipleSpaces > 0)
      {
        // Only horizontal whitespace is matched. Example: min 2, max 4 replaces runs of 2 to 4
        // spaces, and a run of 6 matches as 4 then 2.
        regMulti = new("[^\\S\\r\\n]{" + minMultipleSpaces.ToString(CultureInfo.InvariantCulture) + "," + maxMultipleSpaces.ToString(CultureInfo.InvariantCulture) + "}");
      }
      else
      {
        regMulti = new("[^\\S\\r\\n]{" + minMultipleSpaces.ToString(CultureInfo.InvariantCulture) + ",}");
      }
      if (resultingSpaces == 0)
      {
        return regMulti.Replace(sString.Trim(), string.Empty);
      }
      else
      {
        return regMulti.Replace(sString.Trim(), new string(' ', resultingSpaces));
      }
    }

    /// <summary>
    /// Supprime les sauts de ligne, caractères spéciaux et espaces multiples de la chaîne.<br/>
    /// Utile pour la chaîne résultatnte d’un appel XSLT.
    /// </summary>
    public static string Flatten(this string sString)
    {
      if (!string.IsNullOrEmpty(sString))
      {
        // Unlike RemoveMultipleWhitespaces, this also folds line breaks into one space.
        return s_WhitespaceAndNewLine.Replace(sString.Trim(), " ").Trim();
      }
      else
      {
        return sString;
      }
    }

    /// <summary>
    /// Supprime les espaces dans un retour Json pour le rendre lisible par les outils de stream.
    /// </summary>
    public static string JsonRemoveSpaces(this string json)
    {
      if (string.IsNullOrEmpty(json))
      {
        return json;
      }
      char jsonQuote = '"';
      char jsonSlash = '\\';
      char[] jsonChars = json.ToCharArray();
      StringBuilder jsonResult = new StringBuilder();

      bool insideJSonSchemaString = false;
      char previousChar = '\0';
      foreach (char jsonChar in jsonChars)
      {
        // Whitespace is dropped only outside string literals, so spaces inside JSON values are
        // kept.
        if (!(char.IsWhiteSpace(jsonChar) && !insideJSonSchemaString))
        {
          // A quote preceded by a backslash does not toggle the string state. An escaped backslash
          // before a closing quote ("\\") does not escape that quote.
          if (jsonChar == jsonQuote && previousChar != jsonSlash)
          {
            insideJSonSchemaString = !insideJSonSchemaString;
          }
          jsonResult.Append(jsonChar);
          previousChar = (jsonChar == jsonSlash && previousChar == jsonSlash) ? '\0' : jsonChar;
        }
      }
      return jsonResult.ToString();
    }

    /// <summary>
    /// Etends les chaînes de caractères pour retourner un Departement.
    /// </summary>
    public static Departement ToDepartement(this string num)
    {
      if (string.IsNullOrEmpty(num))
      {
        return Departement.NonDefini;
      }
      num = num.Trim();
      if (num.Length >= 2)
      {
        // Only the first two characters count. Values above 95 give NonDefini, and a parsed value
        // that is not a defined member is still cast as is.
        string scode = num.Substring(0, 2);
        if (!int.TryParse(scode, out int code))
        {
          return Departement.NonDefini;
        }
        if (code > 95)
        {
          return Departement.NonDefini;
        }
        return (Departement)code;
      }
      return Departement.NonDefini;
    }

    /// <summary>
    /// Force une chaîne vide à devenir null.
    /// </summary>
    public static string? ForceEmptyToNull(this string value)
    {
      if (!string.IsNullOrEmpty(value))
      {
        return value;
      }
      else
      {
        return null;
      }
    }

    /// <summary>
    /// Force une chaine à avoir une longueur limitée. 
    /// </summary>
    public static string ToTruncated(this string value, int iMaxLength)
    {
      if (string.IsNullOrEmpty(value))
      {
        return string.Empty;
      }
      string value2 = value.Trim();
      if (value2.Length <= iMaxLength)
      {
        return value2;
      }
      else
      {
        // Trimming happens before measuring. A negative maximum throws from the range operator.
        return value2[..iMaxLength];
      }
    }

    private static readonly Regex s_WhitespaceAndNewLine = new Regex(@"\s+");

    private static readonly Regex s_WhitespaceOnly = new Regex(@"[^\S\r\n]+");

    private static Regex Convert(string pattern)
    {
      if (pattern == null)
      {
        throw new ArgumentNullException(nameof(pattern));
      }
      pattern = pattern.Trim();
      if (pattern.Length == 0)
      {
        throw new ArgumentException(CB_Extensions.Convert_PatternIsEmpty);
      }
      // Characters that are not valid in a file name are rejected before conversion.
      if (Regex.IsMatch(pattern, @"[\/:<>|""]", RegexOptions.Compiled))
      {
        throw new ArgumentException(CB_Extensions.Convert_PatternContainsIllegalCharacters);
      }
      // On choppe le dernier Group dans un éventuel nom de fichier, y compris dans le cas où il y aurait un ? dans le nom du fichier.
      var hasExtension = Regex.IsMatch(pattern, @"^\s*.+\.([^\.]+)\s*$", RegexOptions.Compiled);
      // Set when the pattern has a '?' or an extension whose length is not 3. Only a 3-letter
      // extension without '?' may be followed by more characters.
      bool nomFichierAvecExtension3LettresMax = false;
      // On check si la fin de la chaine correspond à une extension d'exactement 3 caractères.
      if (Regex.IsMatch(pattern, @"\?", RegexOptions.Compiled))
      {
        nomFichierAvecExtension3LettresMax = true;
      }
      else if (hasExtension)
      {
        nomFichierAvecExtension3LettresMax = Regex.Match(pattern, @"^\s*.+\.([^\.]+)\s*$", RegexOptions.Compiled).Groups[1].Length != 3;
      }

      // On échappe le motif puis on convertit les * et ? en expressions régulières.
      var greedyMatchingString = Regex.Escape(pattern);
      // Escaped "\*" becomes ".*" and escaped "\?" becomes a single "."; the match is anchored at
      // both ends.
      greedyMatchingString = "^" + Regex.Replace(greedyMatchingString, @"\\\*", ".*");
      greedyMatchingString = Regex.Replace(greedyMatchingString, @"\\\?", ".");
      if (!nomFichierAvecExtension3LettresMax & hasExtension) // Si on n'a pas de ? dans le pattern et que l'extension fait 3 caractères, elle peut être suivie d'autres caractères.
      {
        // Example: "*.htm" also matches "page.html", but "*.js" does not match "a.json".
        greedyMatchingString += @"[^.]*";
      }
      greedyMatchingString += "$"; // On doit obligatoirement être à la fin de la chaine analysée.
      return new Regex(greedyMatchingString, RegexOptions.IgnoreCase | RegexOptions.Compiled);
    }
  }
}
