using System;
using System.Runtime.Serialization;

namespace GallaTor.Objets.Core
{
	/// <summary>
	/// Exception d'erreur d'initialisation d'une collection.
	/// Se produit dans le système de DataBinding.
	/// </summary>
	[Serializable()]
	public sealed class ObjectDataLoadException : Exception
	{
		/// <summary>
		/// Constructeur de la classe ObjectDataLoadException
		/// </summary>
		public ObjectDataLoadException() : base()
		{ }

		/// <summary>
		/// Constructeur de la classe ObjectDataLoadException
		/// </summary>
		/// <param name="message">Message de l'erreur.</param>
		public ObjectDataLoadException(string message) : base(message)
		{ }

		/// <summary>
		/// Constructeur de la classe ObjectDataLoadException
		/// </summary>
		/// <param name="message">Message de l'erreur.</param>
		/// <param name="innerException">Exception ayant déclenché celle en cours.</param>
		public ObjectDataLoadException(string message, Exception innerException) : base(message, innerException)
		{ }

		/// <summary>
		/// Constructeur de la classe ObjectDataLoadException
		/// </summary>
		private ObjectDataLoadException(SerializationInfo info, StreamingContext context) : base(info, context)
		{ }
	}
}
