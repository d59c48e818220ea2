using GallaTor.Objets.Core;
using System;

namespace GallaTor.Data
{
	/// <summary>
	/// Classe représentant les arguments de l'événement <see cref="UIEventType.DataProcessing"/>.
	/// </summary>
	public sealed class DataProcessingEventArgs : EventArgs
	{
		/// <summary>
		/// Constructeur de <see cref="DataProcessingEventArgs"/>.
		/// </summary>
		/// <param name="eventType">Type d'événement déclenché.</param>
		/// <param name="eventArgs">Données de l'événement à transmettre.</param>
		public DataProcessingEventArgs(DataProcessingEventType eventType, EventArgs eventArgs)
		{
			// EventArgs holds the specific arguments of the event, and EventType tells which kind
			// to expect.
			EventType = eventType;
			EventArgs = eventArgs;
		}

		/// <summary>
		/// Obtient le type d'événement déclenché.
		/// </summary>
		public DataProcessingEventType EventType { get; private set; }

		/// <summary>
		/// Obtient les données de l'événement à transmettre.
		/// </summary>
		public EventArgs EventArgs { get; private set; }
	}
}
