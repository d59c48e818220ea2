namespace GallaTor.UI.Core
{
	/// <summary>
	/// Class pour la progression d'une opération.
	/// </summary>
	/// <typeparam name="T">Object de progression</typeparam>
	public sealed class ProgressInfo<T>
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="ProgressInfo{T}" /> class.
		/// </summary>
		/// <param name="position">The position.</param>
		/// <param name="maximum">The maximum.</param>
		/// <param name="message">The message.</param>
		/// <param name="entity">The entity.</param>
		public ProgressInfo(int position, int maximum, string message, T entity)
		{
			// Position is not checked against maximum, so a caller may pass position greater than
			// maximum.
			Position = position;
			Maximum = maximum;
			Message = message;
			// Entity may be null or default(T). It is stored as is.
			Entity = entity;
		}

		/// <summary>
		/// Position de l'opération
		/// </summary>
		public int Position { get; private set; }

		/// <summary>
		/// Maximum de l'opération
		/// </summary>
		public int Maximum { get; private set; }

		/// <summary>
		/// Message de l'opération
		/// </summary>
		public string Message { get; private set; }
		
		/// <summary>
		/// Entity de progression de l'opération
		/// </summary>
		public T Entity { get; private set; }
	}

	/// <summary>
	/// Class pour la progression d'une opération.
	/// </summary>
	public sealed class ProgressInfo
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="ProgressInfo"/> class.
		/// </summary>
		/// <param name="position">The position.</param>
		/// <param name="maximum">The maximum.</param>
		/// <param name="message">The message.</param>
		public ProgressInfo(int position, int maximum, string message)
		{
			// This is the same data as the generic version, for progress updates that carry no
			// entity.
			Position = position;
			Maximum = maximum;
			Message = message;
		}

		/// <summary>
		/// Position de l'opération
		/// </summary>
		public int Position { get; private set; }

		/// <summary>
		/// Maximum de l'opération
		/// </summary>
		public int Maximum { get; private set; }

		/// <summary>
		/// Message de l'opération
		/// </summary>
		public string Message { get; private set; }
	}
}
