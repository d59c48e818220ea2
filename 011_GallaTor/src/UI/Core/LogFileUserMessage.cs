using GallaTor.Common;

namespace GallaTor.UI.Core
{
	/// <summary>
	/// Classe qui permet l'application d'afficher un message au niveau du log.
	/// </summary>
	public sealed class LogFileUserMessage : BaseUserMessage
	{
		/// <summary>
		/// Retourne la méthode en écriture dans le fichier log
		/// </summary>
		protected override BaseLogWriter InnerLogWriter
		{
			// Always writes to MessageLogger.LogWriter. This is the fallback UserMessage uses when
			// no handler was set for a message type.
			get { return MessageLogger.LogWriter; }
		}
	}
}
