namespace GallaTor.Objets.Security
{
	/// <summary>
	/// Contient toutes les security roles
	/// </summary>
	public static class SecurityRoles
	{
		/// <summary>
		/// Nom du rôle de sécurité spécifique
		/// </summary>
		public static string SecurityRoleVelbeTro
		{
			// Role name compared by IsInRole against the profile strings. It must match them
			// exactly.
			get { return "Security_Role_VelbeTro"; }
		}
	}
}
