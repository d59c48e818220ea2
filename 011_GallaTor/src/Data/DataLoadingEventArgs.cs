using System;

namespace GallaTor.Data
{
	/// <summary>
	/// Classe représentant les arguments de l'événement <see cref="UIEventType.DataLoading"/>.
	/// </summary>
	public sealed class DataLoadingEventArgs : EventArgs
	{
		/// <summary>
		/// Constructeur de <see cref="DataLoadingEventArgs"/>.
		/// </summary>
		/// <param name="iCourant">Compteur courant.</param>
		/// <param name="iTotal">Nombre maximum.</param>
		/// <param name="processUniqueId">ID de l'opération en cours.</param>
		public DataLoadingEventArgs(int iCourant, int iTotal, Guid processUniqueId)
		{
			// Values are stored as given; nothing checks that Courant stays within Total.
			Total = iTotal;
			Courant = iCourant;
			ProcessUniqueId = processUniqueId;
		}

		/// <summary>
		/// Obtient le nombre maximum de pas.
		/// </summary>
		public int Total { get; private set; }

		/// <summary>
		/// Obtient le compteur courant.
		/// </summary>
		public int Courant { get; private set; }

		/// <summary>
		/// Obtient l'ID de l'opération en cours.
		/// </summary>
		public Guid ProcessUniqueId { get; private set; }
	}
}
