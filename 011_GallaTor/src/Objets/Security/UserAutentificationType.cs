namespace GallaTor.Objets.Security
{
	/// <summary>
	/// Type d'authentification 
	/// </summary>
	public enum UserAutentificationType
	{
		/// <summary>
		/// Non défini
		/// </summary>
		NonDefini = 0,

		/// <summary>
		/// Authentification par domaine
		/// </summary>
		Domaine = 1,

		/// <summary>
		/// Authentification par ordinateur local
		/// </summary>
		OrdinateurLocal = 2,

		/// <summary>
		/// Authentification dans la base
		/// </summary>
		Application = 3,
	}
}
