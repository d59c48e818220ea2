using GallaTor.Data.Common;
using GallaTor.Extensions;

namespace GallaTor.Data
{
	/// <summary>
	/// Classe contenant les paramètres de connexion à la base de données.
	/// </summary>
	public sealed class DatabaseConnectParams
	{
		/// <summary>
		/// Constructeur de <see cref="DatabaseConnectParams"/>.
		/// </summary>
		public DatabaseConnectParams()
		{
			// Every text field starts empty rather than null, which NomServeurPlusDB relies on
			// with its empty tests.
			IdDatabase = DatabaseName.NonDefini;
			ChaineConnexion = string.Empty;
			Serveur = string.Empty;
			BaseDonnees = string.Empty;
			Instance = string.Empty;
			AppRole = string.Empty;
			AppRolePassword = string.Empty;
		}

		/// <summary>
		/// Obtient ou définit l'ID de la base de données (STANDARD ou SHARED).
		/// </summary>
		public DatabaseName IdDatabase { get; set; }

		/// <summary>
		/// Obtient ou définit la chaîne de connexion complète à la base de données.
		/// </summary>
		public string ChaineConnexion { get; set; }

		/// <summary>
		/// Obtient ou définit le nom du serveur SQL.
		/// </summary>
		public string Serveur { get; set; }

		/// <summary>
		/// Obtient ou définit le nom de la base de données.
		/// </summary>
		public string BaseDonnees { get; set; }

		/// <summary>
		/// Obtient ou définit le nom de l'instance SQL.
		/// </summary>
		public string Instance { get; set; }

		/// <summary>
		/// Obtient ou définit le nom du "role" utilisé pour le contrôle d'accès à la base de données.
		/// </summary>
		public string AppRole { get; set; }

		/// <summary>
		/// Obtient ou définit le mot de passe du "role" utilisé pour le contrôle d'accès à la base de données.
		/// </summary>
		public string AppRolePassword { get; set; }

		/// <summary>
		/// Obtient le libellé plus court à utiliser pour les traces.
		/// </summary>
		public string NomServeurPlusDB
		{
			get
			{
				// Both the server and the database name are needed; if either is empty the label
				// is empty.
				if (string.IsNullOrEmpty(Serveur) | string.IsNullOrEmpty(BaseDonnees))
				{
					return string.Empty;
				}

				if (string.IsNullOrEmpty(Instance) == false)
				{
					return CB_Data.DatabaseConnectParams_NomServeurPlusDB_ServerDbInstance.ToFormatInvariant(BaseDonnees, Serveur, Instance);
				}
				else
				{
					return CB_Data.DatabaseConnectParams_NomServeurPlusDB_ServerDb.ToFormatInvariant(BaseDonnees, Serveur);
				}
			}
		}
	}
}
