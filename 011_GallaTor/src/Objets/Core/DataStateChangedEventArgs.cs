using System;

namespace GallaTor.Objets.Core
{
	/// <summary>
	/// Paramètres de l'évènement de changement d'état des données
	/// </summary>
	public sealed class DataStateChangedEventArgs : EventArgs
	{
		/// <summary>
		/// Constructeur de la classe DataStateChangedEventArgs.
		/// </summary>
		/// <param name="eOldState">Ancien état</param>
		/// <param name="eNewState">Nouvel état</param>
		public DataStateChangedEventArgs(DataState eOldState, DataState eNewState)
		{
			// Both states are captured as they were when the event was created, so handlers can
			// compare the old state with the new one.
			OldState = eOldState;
			NewState = eNewState;
		}

		public DataState OldState
		{
			get;
			private set;
		}

		public DataState NewState
		{
			get;
			private set;
		}
	}
}
