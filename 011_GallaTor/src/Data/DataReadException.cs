using System;
using System.Data.Common;
using System.Runtime.Serialization;

namespace GallaTor.Data
{
	/// <summary>
	/// Exception de lecture de valeur où le type cible est invalide.
	/// </summary>
	[Serializable]
	public class DataReadException : DbException
	{
		/// <summary>
		/// Constructeur de <see cref="DataReadException"/>.
		/// </summary>
		public DataReadException()
			: base()
		{
		}

		/// <summary>
		/// Constructeur de <see cref="DataReadException"/>, avec message.
		/// </summary>
		/// <param name="message">Message de l'exception.</param>
		public DataReadException(string message)
			: base(message)
		{
		}

		/// <summary>
		/// Constructeur de <see cref="DataReadException"/>, avec message et exception liée.
		/// </summary>
		/// <param name="message">Message de l'exception.</param>
		/// <param name="innerException">Exception ayant causé l'exception.</param>
		public DataReadException(string message, Exception innerException)
			: base(message, innerException)
		{
		}

		/// <summary>
		/// Constructeur de <see cref="DataReadException"/>, avec message et erreur.
		/// </summary>
		/// <param name="message">Message de l'exception.</param>
		/// <param name="errorCode">Code d'erreur spécifique à la base de données.</param>
		public DataReadException(string message, int errorCode)
			 : base(message, errorCode)
		{
		}

		/// <summary>
		/// Constructeur de <see cref="DataReadException"/>, avec informations de sérialisation et contexte de streaming.
		/// </summary>
		/// <param name="info">Informations de sérialisation.</param>
		/// <param name="context">Contexte de source du streaming.</param>
		protected DataReadException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
	}
}
