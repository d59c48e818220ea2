namespace GallaTor.Objets.Security
{
	/// <summary>
	/// Utilisateur par défaut sans droits spécifiques
	/// </summary>
	internal sealed class CoreUser : BaseUser
	{
		/// <summary>
		/// Constructeur
		/// </summary>
		public CoreUser()
			: base(string.Empty, string.Empty)
		{
			
		}

		/// <summary>
		/// The default user is never the specific owner user and never running home.
		/// </summary>
		protected override bool CheckIsVelbeTro()
		{
			return false;
		}

		protected override bool CheckIsRunningHome()
		{
			return false;
		}
	}
}
