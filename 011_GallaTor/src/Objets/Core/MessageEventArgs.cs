using GallaTor.UI.Core;
using System;

namespace GallaTor.Objets.Core
{
	/// <summary>
	/// Classe des paramètres d'un évènement de message
	/// </summary>
	public sealed class MessageEventArgs : EventArgs
	{
		/// <summary>
		/// Constructeur de la classe MessageEventArgs.
		/// </summary>
		/// <param name="sMessage">Message à fournir.</param>
		/// <param name="eIcone">Icône du message.</param>
		public MessageEventArgs(string sMessage, FormIcons eIcone)
		{
			// The message and icon are stored as given and are read-only afterwards.
			Message = sMessage;
			Icone = eIcone;
		}

		public string Message
		{
			get;
			private set;
		}

		public FormIcons Icone
		{
			get;
			private set;
		}
	}
}
