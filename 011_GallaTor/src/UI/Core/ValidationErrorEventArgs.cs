using System;

namespace GallaTor.UI.Core
{
	/// <summary>
	/// classe utilisé lors du dispatch de l'evenement d'erreur
	/// </summary>
	public sealed class ValidationErrorEventArgs : EventArgs
	{
		/// <summary>
		/// Constructeur
		/// </summary>
		/// <param name="sMessage">Message de l'erreur</param>
		public ValidationErrorEventArgs(string sMessage)
		{
			// Null or empty messages are stored unchanged.
			Message = sMessage;
		}

		/// <summary>
		/// Gets the message.
		/// </summary>
		/// <value>The message.</value>
		public string Message { get; private set; }
	}
}
