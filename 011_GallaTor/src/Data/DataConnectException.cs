using System;
using System.Data.Common;
using System.Runtime.Serialization;

namespace GallaTor.Data
{
	/// <summary>
	/// Exception de connexion à la base de données.
	/// </summary>
	public class DataConnectException : DbException
	{
		/// <summary>
		/// Constructeur de <see cref="DataConnectException"/>.
		/// </summary>
		public DataConnectException()
			: base()
		{
		}

		/// <summary>
		/// Constructeur de <see cref="DataConnectException"/>, avec message.
		/// </summary>
		/// <param name="message">Message de l'exception.</param>
		public DataConnectException(string message)
			: base(message)
		{
		}

		/// <summary>
		/// Constructeur de <see cref="DataConnectException"/>, avec message et exception liée.
		/// </summary>
		/// <param name="message">Message de l'exception.</param>
		/// <param name="innerException">Exception ayant causé l'exception.</param>
		public DataConnectException(string message, Exception innerException)
			: base(message, innerException)
		{
		}

		/// <summary>
		/// Constructeur de <see cref="DataConnectException"/>, avec message et erreur.
		/// </summary>
		/// <param name="message">Message de l'exception.</param>
		/// <param name="errorCode">Code d'erreur spécifique à la base de données.</param>
		public DataConnectException(string message, int errorCode)
			 : base(message, errorCode)
		{
		}

		/// <summary>
		/// Constructeur de <see cref="DataConnectException"/>, avec informations de sérialisation et contexte de streaming.
		/// </summary>
		/// <param name="info">Informations de sérialisation.</param>
		/// <param name="context">Contexte de source du streaming.</param>
		protected DataConnectException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
	}
}
