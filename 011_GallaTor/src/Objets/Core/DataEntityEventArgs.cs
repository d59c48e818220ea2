using System;

namespace GallaTor.Objets.Core
{
	/// <summary>
	/// Classe des paramètres d'un event DataEntity
	/// </summary>
	public sealed class DataEntityEventArgs : EventArgs
	{

		public DataEntityEventArgs(DataEntity entity)
		{
			// The entity is stored as given, even if it is null.
			Entity = entity;
		}

		public DataEntity Entity
		{
			get;
			private set;
		}
	}
}
