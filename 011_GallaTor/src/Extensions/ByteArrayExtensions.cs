using System.Text;

namespace GallaTor.Extensions
{
	/// <summary>
	/// Diverses méthodes d'extentions sur les octets.
	/// </summary>
	public static class ByteArrayExtensions
	{
		/// <summary>
		/// Formate un tableau de bytes en chaine de caractère hexadécimaux majuscules.
		/// </summary>
		/// <param name="bArray">Un tableau de bytes.</param>
		/// <returns>Une chaine de caractères.</returns>
		public static string ToUpperHexString(this byte[] bArray)
		{
			if (bArray == null)
			{
				throw new ArgumentNullException(nameof(bArray));
			}

			// Each byte gives exactly two characters, so the capacity is exact. An empty array
			// returns an empty string.
			var sb = new StringBuilder(bArray.Length * 2);
			for (int i = 0, l = bArray.Length - 1; i <= l; i++)
			{
				// A width of 2 keeps leading zeros, so 0x0A becomes "0A" and not "A".
				_ = sb.Append(bArray[i].ToUpperHexString(2));
			}

			return sb.ToString();
		}

		/// <summary>
		/// Formate un tableau de bytes en chaine de caractère hexadécimaux minuscules.
		/// </summary>
		/// <param name="bArray">Un tableau de bytes.</param>
		/// <returns>Une chaine de caractères.</returns>
		public static string ToLowerHexString(this byte[] bArray)
		{
			if (bArray == null)
			{
				throw new ArgumentNullException(nameof(bArray));
			}

			var sb = new StringBuilder(bArray.Length * 2);
			for (int i = 0, l = bArray.Length - 1; i <= l; i++)
			{
				// A width of 2 keeps leading zeros, so 0x0A becomes "0a", keeping every byte at
				// two characters.
				_ = sb.Append(bArray[i].ToLowerHexString(2));
			}

			return sb.ToString();
		}
	}
}
