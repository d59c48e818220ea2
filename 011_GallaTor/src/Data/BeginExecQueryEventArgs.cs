using System;
using System.Data.Common;

namespace GallaTor.Data
{
	/// <summary>
	/// Classe représentant les arguments de l'événement <see cref="UIEventType.BeginExecQuery"/>.
	/// </summary>
	public sealed class BeginExecQueryEventArgs : EventArgs
	{
		/// <summary>
		/// Constructeur de <see cref="BeginExecQueryEventArgs"/>.
		/// </summary>
		/// <param name="oCmd">Commande SQL en cours d'exécution.</param>
		/// <param name="processUniqueId">ID de l'opération en cours.</param>
		public BeginExecQueryEventArgs(DbCommand oCmd, Guid processUniqueId)
		{
			// Stores the command as given, with no null check.
			DBCommand = oCmd;
			ProcessUniqueId = processUniqueId;
		}

		/// <summary>
		/// Obtient la commande en cours d'exécution.
		/// </summary>
		public DbCommand DBCommand { get; private set; }

		/// <summary>
		/// Obtient l'ID de l'opération en cours.
		/// </summary>
		public Guid ProcessUniqueId { get; private set; }
	}
}
