using System;

namespace GallaTor.Data
{
	/// <summary>
	/// Classe représentant les arguments de l'événement <see cref="UIEventType.BeginLoadData"/>.
	/// </summary>
	public sealed class BeginLoadDataEventArgs : EventArgs
	{
		/// <summary>
		/// Constructeur de <see cref="BeginLoadDataEventArgs"/>.
		/// </summary>
		/// <param name="iTotal">Nombre maximum.</param>
		/// <param name="processUniqueId">ID de l'opération en cours.</param>
		public BeginLoadDataEventArgs(int iTotal, Guid processUniqueId)
		{
			// Total is the number of steps expected for the load tied to processUniqueId.
			Total = iTotal;
			ProcessUniqueId = processUniqueId;
		}

		/// <summary>
		/// Obtient le nombre maximum de pas.
		/// </summary>
		public int Total { get; private set; }

		/// <summary>
		/// Obtient l'ID de l'opération en cours.
		/// </summary>
		public Guid ProcessUniqueId { get; private set; }
	}
}
