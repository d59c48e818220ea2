using System.Data;

namespace GallaTor.TimeDateHelpers
{
	/// <summary>
	/// C'est la class qui gère les DateOnly
	/// </summary>
	public static class DateOnlyHelper
	{
		/// <summary>
		/// a partir d'un champ DateTime, retourne la version DateOnly
		/// </summary>
		/// <param name="dRow">la ligne en question</param>
		/// <param name="fieldName">Le nom du champ</param>
		/// <returns>La version en question</returns>
		public static DateOnly FromDB(DataRow? dRow, string fieldName)
		{
			ArgumentNullException.ThrowIfNull(dRow);
			ArgumentException.ThrowIfNullOrWhiteSpace(fieldName);
			// A DBNull field maps to default(DateOnly), 1 January of year 1, which callers cannot
			// tell apart from a stored date of that day.
			if (dRow.IsNull(fieldName))
			{
				return default;
			}
			// The cast throws InvalidCastException if the column holds anything other than a
			// DateTime.
			DateTime dt = (DateTime)dRow[fieldName];
			return DateOnly.FromDateTime(dt);
		}
		/// <summary>
		/// Fonction statique pour usage propre...
		/// </summary>
		public static DateOnly Now
		{
			get
			{
				// Uses local time, not UTC.
				return DateOnly.FromDateTime(DateTime.Now);
			}
		}
	}
}
