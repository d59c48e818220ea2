using System;
using GallaTor.Extensions;

namespace GallaTor.UI.Core
{
	/// <summary>
	/// Arg pour afficher des informations dans la status strip
	/// </summary>
	public sealed class StatusSetInfoEventArgs : EventArgs
	{
		/// <summary>
		/// Constructeur
		/// </summary>
		/// <param name="iconIndex">Index de l'icon de la status strip</param>
		/// <param name="sMessage">Message à afficher</param>
		/// <param name="args">Params a rajouter au message</param>
		public StatusSetInfoEventArgs(int iconIndex, string sMessage, params object[] args)
		{
			//Lance une exception si le texte est null ou vide
			if (string.IsNullOrEmpty(sMessage))
			{
				// An empty string is rejected too, even though ArgumentNullException is the
				// exception thrown.
				throw new ArgumentNullException("sMessage");
			}

			IconIndex = iconIndex;

			// Args are merged into the text before trimming. For example, " {0} ok " with 3 gives
			// "3 ok".
			Message = sMessage.ToFormat(args).Trim();

			// This overload always asks for events to be processed. Use the other constructor to
			// turn that off.
			DoEvents = true;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="iconIndex">Index de l'icon de la status strip</param>
		/// <param name="sMessage">Message à afficher</param>
		/// <param name="bDoEvents">Indique si les événements doivent être traités</param>
		/// <param name="args">Params a rajouter au message</param>
		public StatusSetInfoEventArgs(int iconIndex, string sMessage, bool bDoEvents, params object[] args)
		{
			//Lance une exception si le texte est null ou vide
			if (string.IsNullOrEmpty(sMessage))
			{
				throw new ArgumentNullException("sMessage");
			}

			IconIndex = iconIndex;

			Message = sMessage.ToFormat(args).Trim();

			DoEvents = bDoEvents;
		}

		/// <summary>
		/// Index de l'icon de la status strip
		/// </summary>
		public int IconIndex { get; private set; }

		/// <summary>
		/// Message à afficher
		/// </summary>
		public string Message { get; private set; }

		/// <summary>
		/// Gets the do events.
		/// </summary>
		/// <value>
		/// The do events.
		/// </value>
		public bool DoEvents { get; private set; }
	}
}
