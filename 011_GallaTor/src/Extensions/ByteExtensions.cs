using System.Globalization;

namespace GallaTor.Extensions
{
	/// <summary>
	/// Diverses méthodes d'extentions sur les bytes.
	/// </summary>
	public static class ByteExtensions
	{
		/// <summary>
		/// Formate un byte.
		/// </summary>
		/// <param name="bNum">Le byte à formater.</param>
		/// <returns>La chaine formatée.</returns>
		public static string ToNumberString(this byte bNum)
		{
			// Byte values are at most 255, so N0 never emits a thousands separator.
			return bNum.ToString("N0", CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// Formate un byte pour qu'il ait le nombre de chiffres voulus.
		/// </summary>
		/// <param name="bNum">Le byte à formater.</param>
		/// <param name="nb">Le nombre de chiffres pour le byte. Si le byte contient moins de chiffres que le paramètre, on complète avec des zéros.</param>
		/// <returns>La chaine formatée..</returns>
		public static string ToNumberFixedString(this byte bNum, int nb)
		{
			// D pads with zeros. For example, 7 with nb = 3 gives "007". A value that is already
			// wider is never truncated.
			var format = $"D{nb}".ToFormatInvariant();
			return bNum.ToString(format, CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// Formate un byte selon un format passé en paramètre.
		/// </summary>
		/// <param name="bNum">Le byte à formater.</param>
		/// <param name="format">Le format à appliquer.</param>
		/// <returns>La chaine formatée..</returns>
		public static string ToCustomString(this byte bNum, string format)
		{
			return bNum.ToString(format, CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// Formate un byte en chaine hexadécimale (majuscules).
		/// </summary>
		/// <param name="bNum">Le byte à formater.</param>
		/// <returns>La chaine formatée..</returns>
		public static string ToUpperHexString(this byte bNum)
		{
			// Without a width there is no padding, so 10 gives "A". Use the overload with nb to
			// get fixed widths.
			return bNum.ToString("X", CultureInfo.InvariantCulture);
		}

		/// <summary>
		/// Formate un byte en chaine hexadécimale (majuscules).
		/// </summary>
		/// <param name="bNum">Le byte à formater.</param>
		/// <param name="nb">Le nombre de chiffres pour le byte. Si le byte contient moins de chiffres que le paramètre, on complète avec des zéros.</param>
		/// <returns>La chaine formatée..</returns>
		public static string ToUpperHexString(this byte bNum, int nb)
		{
			// nb sets the minimum digit count. For example, 10 with nb = 2 gives "0A".
			var format = $"X{nb}".ToFormatInvariant();
			return bNum.ToString(format, CultureInfo.InvariantCulture);
		}

		/// <summary>
		/// Formate un byte en chaine hexadécimale (miniscules).
		/// </summary>
		/// <param name="bNum">Le byte à formater.</param>
		/// <returns>La chaine formatée..</returns>
		public static string ToLowerHexString(this byte bNum)
		{
			// Without a width there is no padding, so 10 gives "a".
			return bNum.ToString("x", CultureInfo.InvariantCulture);
		}

		/// <summary>
		/// Formate un byte en chaine hexadécimale (miniscules).
		/// </summary>
		/// <param name="bNum">Le byte à formater.</param>
		/// <param name="nb">Le nombre de chiffres pour le byte. Si le byte contient moins de chiffres que le paramètre, on complète avec des zéros.</param>
		/// <returns>La chaine formatée..</returns>
		public static string ToLowerHexString(this byte bNum, int nb)
		{
			// The minimum width works as in the upper-case overload. For example, 10 with nb = 2
			// gives "0a".
			var format = $"x{nb}".ToFormatInvariant();
			return bNum.ToString(format, CultureInfo.InvariantCulture);
		}

		/// <summary>
		/// Formate un byte en chiffre romain.
		/// </summary>
		/// <param name="bNum">Le byte à formater.</param>
		/// <returns>La chaine formatée..</returns>
		public static string ToChiffresRomains(this byte bNum)
		{
			// The byte is widened to int, so the int conversion handles every value, including 0.
			return ((int)bNum).ToChiffresRomains();
		}
	}
}
