using System.Text;

namespace GallaTor.Extensions
{
  /// <summary>
  /// Writes fixed-width report lines framed by a border character; every method rejects widths
  /// below 10.
  /// </summary>
  public static class StreamWriterExtensions
  {
    /// <summary>
    /// Écrit une bordure horizontale dans un StreamWriter.
    /// </summary>
    /// <param name="writer">Le StreamWriter dans lequel écrire la bordure.</param>
    /// <param name="borderChar">Le caractère à utiliser pour la bordure.</param>
    /// <param name="largeur">La largeur de la bordure.</param>
    public static void WriteHorizontalBorder(this StreamWriter writer, char borderChar, int largeur)
    {
      ArgumentNullException.ThrowIfNull(writer);
      if (largeur < 10)
      {
        throw new ArgumentOutOfRangeException(nameof(largeur), "La largeur doit être au minimum de 10 caractères.");
      }
      writer.WriteLine(new string(borderChar, largeur));
    }

    /// <summary>
    /// Écrit une ligne vide entourée de bordures avec une largeur spécifiée.
    /// </summary>
    /// <param name="writer">Le StreamWriter dans lequel écrire</param>
    /// <param name="borderChar">Le caractère de bordure utilisé.</param>
    /// <param name="totalWidth">La largeur totale de la ligne (bordure + contenu).</param>
    public static void WriteNothingWithBorder(this StreamWriter writer, char borderChar, int totalWidth)
    {
      WriteDataWithBorder(writer, borderChar, 0, totalWidth, string.Empty);
    }

    /// <summary>
    /// Écrit du texte entouré de bordures avec un espacement à gauche.
    /// </summary>
    /// <param name="writer">Le StreamWriter dans lequel écrire</param>
    /// <param name="borderChar">Le caractère de bordure utilisé.</param>
    /// <param name="leftPadding">Le nombre d'espaces à ajouter à gauche.</param>
    /// <param name="totalWidth">La largeur totale de la ligne (bordure + contenu).</param>
    /// <param name="text">Le texte à afficher dans la ligne.</param>
    public static void WriteDataWithBorder(this StreamWriter writer, char borderChar, int leftPadding, int totalWidth, string text)
    {
      WriteDataWithBorder(writer, borderChar, leftPadding, totalWidth, string.Empty, text);
    }

    /// <summary>
    /// Écrit du texte entouré de bordures avec un espacement à gauche.
    /// </summary>
    /// <param name="writer">Le StreamWriter dans lequel écrire</param>
    /// <param name="borderChar">Le caractère de bordure utilisé.</param>
    /// <param name="leftPadding">Le nombre d'espaces à ajouter à gauche.</param>
    /// <param name="totalWidth">La largeur totale de la ligne (bordure + contenu).</param>
    /// <param name="headerText">Le texte d’en-tête.</param>
    /// <param name="splittableText">Le texte à afficher dans la ligne et qui sera splitté.</param>
    public static void WriteDataWithBorder(this StreamWriter writer, char borderChar, int leftPadding, int totalWidth, string headerText, string splittableText)
    {
      ArgumentNullException.ThrowIfNull(writer);
      if (leftPadding < 0)
      {
        throw new ArgumentOutOfRangeException(nameof(leftPadding), "L'espacement à gauche ne peut être un nombre négatif.");
      }
      if (totalWidth < 10)
      {
        throw new ArgumentOutOfRangeException(nameof(totalWidth), "La largeur totale de la ligne doit être au minimum de 10 caractères.");
      }

      StringBuilder sbPrefix = new StringBuilder();
      StringBuilder sbPrefixPad = new StringBuilder();

      sbPrefix.Append($"{borderChar}{new string(' ', leftPadding)}{headerText}");
      sbPrefixPad.Append($"{borderChar}{new string(' ', leftPadding)}{new string(' ', headerText.Length)}");
      string[] words = splittableText.Split(' ');
      // Space left for words after the prefix and the two border positions. Example: width 40,
      // padding 2 and header "Nom: " give a prefix of 8, so 30 remain.
      int availableWidth = totalWidth - sbPrefix.Length - 2;  // 2 bordures
      List<string> lines = [];
      string currentLine = string.Empty;

      foreach (string word in words)
      {
        // The +1 counts the separating space that the join adds before each word.
        if (currentLine.Length + (word.Length + 1) > availableWidth)
        {
          // A word longer than the available width still starts a new line, and the line it was
          // pushed to may be empty; that line then overflows the frame rather than being cut.
          lines.Add(currentLine);
          currentLine = string.Empty;
        }
        // Joining onto an empty current line still inserts a leading space, so each line starts
        // with one space after the prefix.
        currentLine = string.Join(' ', currentLine, word);
      }

      if (currentLine.Length > 0)
      {
        lines.Add(currentLine);
      }

      // Only the first line carries the header text; later lines use the blank-padded prefix of
      // the same length so the wrapped text stays aligned.
      int iCount = 1;
      foreach (string line in lines)
      {
        if (iCount == 1)
        {
          int remainingSpaces = totalWidth - sbPrefix.Length - line.Length - 2;
          // Keeps at least one space before the closing border when a line is longer than the
          // space left, so the right border shifts instead of touching the text.
          if (remainingSpaces < 1)
          {
            remainingSpaces = 1;
          }
          // The extra literal space before the border fills the second of the two border positions
          // reserved in the width.
          writer.WriteLine($"{sbPrefix}{line}{new string(' ', remainingSpaces)} {borderChar}");
        }
        else
        {
          int remainingSpaces = totalWidth - sbPrefixPad.Length - line.Length - 2;
          if (remainingSpaces < 1)
          {
            remainingSpaces = 1;
          }
          writer.WriteLine($"{sbPrefixPad}{line}{new string(' ', remainingSpaces)} {borderChar}");
        }
        iCount++;
      }
    }
  }
}
