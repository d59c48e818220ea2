using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Net;
using System.Net.Sockets;
using System.Security.Principal;
using System.Text;
using GallaTor.Extensions;

namespace GallaTor.Objets.Security
{
	/// <summary>
	/// Base class for users
	/// </summary>
	public abstract class BaseUser : GenericIdentity, IPrincipal
	{
		#region variables

		/// <summary>
		/// Filled lazily, once per instance, through OnPopulateAutorisations. Later changes to the
		/// source are not seen.
		/// </summary>
		private AutorisationDictionary _droits;

		private bool _droitsInitialized;

		private StringCollection _profils;

		private bool _profilsInitialized;

		#endregion

		#region Constructeurs

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="name">Nom de l'identité</param>
		/// <param name="type">Type d'authentification</param>
		protected BaseUser(string name, string type)
			: base(name, type)
		{
			// An empty specific name makes Init use the identity Name as the application user
			// name.
			Init(string.Empty);
		}

		#endregion

		#region Propriétés publiques

		/// <summary>
		/// Get the <see cref="T:System.Security.Principal.IIdentity"></see> of the principal.
		/// </summary>
		/// <value name="property">The identity.</value>
		/// <returns>An <see cref="T:System.Security.Principal.IIdentity"></see> object that represents the identity of the principal.</returns>
		public IIdentity Identity
		{
			// A new GenericPrincipal is built on every access, from the current Profils.
			get { return (GetPrincipal(this)).Identity; }
		}

		#endregion

		#region Méthodes publiques

		/// <summary>
		/// Determines whether the user is in the specified role.
		/// </summary>
		/// <param name="role">The role.</param>
		/// <returns>
		/// 	<c>true</c> if the user is in the specified role; otherwise, <c>false</c>.
		/// </returns>
		public bool IsInRole(string role)
		{
			return (GetPrincipal(this)).IsInRole(role);
		}

		#endregion

		#region Propriétés protégées

		/// <summary>
		/// Get autorisations
		/// </summary>
		/// <value name="property">The autorisations.</value>
		protected AutorisationDictionary Autorisations
		{
			get
			{
				// The flag, rather than a null check, guards the load, so it runs only once even
				// if the override adds nothing. This is not thread-safe.
				if (!_droitsInitialized)
				{
					var dicAutorisations = new AutorisationDictionary();
					OnPopulateAutorisations(dicAutorisations);
					_droits = dicAutorisations;
					_droitsInitialized = true;
				}
				return _droits;
			}
		}

		#endregion

		#region Propriétés

		/// <summary>
		/// Get autorisations
		/// </summary>
		/// <value name="property">The autorisations text.</value>
		public string AutorisationsText
		{
			get
			{
				var sb = new StringBuilder();

				// Entries are joined with newlines and no trailing separator. Dictionary order is
				// not guaranteed.
				foreach (Autorisation autorisation in Autorisations.Values)
				{
					if (sb.Length == 0)
					{
						sb.Append(autorisation.ToString());
					}
					else
					{
						sb.Append(Environment.NewLine + autorisation.ToString());
					}
				}

				return sb.ToString();
			}
		}

		/// <summary>
		/// Get all profils
		/// </summary>
		/// <value name="property">The profils.</value>
		protected StringCollection Profils
		{
			get
			{
				// Same one-time lazy load as Autorisations, through OnPopulateProfils.
				if (!_profilsInitialized)
				{
					var colProfils = new StringCollection();
					OnPopulateProfils(colProfils);
					_profils = colProfils;
					_profilsInitialized = true;
				}
				return _profils;
			}
		}

		/// <summary>
		/// Get all profils into text
		/// </summary>
		/// <value name="property">The profils text.</value>
		public string ProfilsText
		{
			get
			{
				var sb = new StringBuilder();

				foreach (string strProfil in Profils)
				{
					if (sb.Length == 0)
					{
						sb.Append(strProfil);
					}
					else
					{
						// For example, profiles A and B give "A; B".
						sb.Append("; " + strProfil);
					}
				}

				return sb.ToString();
			}
		}

		/// <summary>
		/// Type d'utilisateur (OrdinateurLocal, Domaine, Central, Unknown)
		/// </summary>
		public UserAutentificationType TypeUtilisateur { get; private set; }

		/// <summary>
		/// Nom de l'utilisateur pour l'application
		/// </summary>
		public string ApplicationUserName { get; private set; }

		/// <summary>
		/// Est un spécific user
		/// </summary>
		public bool IsSpecificUser
		{ 
			// True when Init received a distinct specific name. The comparison ignores case and
			// surrounding spaces. It throws if Name is null.
			get { return ApplicationUserName.Trim().ToUpperInvariant() != Name.Trim().ToUpperInvariant(); }
		}

		/// <summary>
		/// Nom de l'utilisateur
		/// </summary>
		public string NomUtilisateur { get; private set; }

		/// <summary>
		/// Nom du domaine de l'utilisateur 
		/// </summary>
		public string Domaine { get; private set; }
		
		/// <summary>
		/// Nom de l'ordinateur sur lequel l'utilisateur est loggué.
		/// </summary>
		public string MachineName { get; private set; }
		
		/// <summary>
		/// Adresse TCPIP
		/// </summary>
		public IPAddress AdresseIP { get; private set; }
		
		/// <summary>
		/// Nom de l'hôte où l'utilisateur est loggué.
		/// </summary>
		public string HostName { get; private set; }

		/// <summary>
		/// Indique si l'utilisateur est loggué sur un domain ou non
		/// </summary>
		public bool IsDomainUser
		{
			get { return !string.IsNullOrEmpty(Domaine); }
		}

		/// <summary>
		/// Gets a value indicating whether this user is the specific owner user.
		/// </summary>
		/// <value>
		///     <c>true</c> if this instance is the specific owner user; otherwise, <c>false</c>.
		/// </value>
		public bool IsVelbeTro
		{
			get { return CheckIsVelbeTro(); }
		}

		/// <summary>
		/// Gets a value indicating whether this instance is running home.
		/// </summary>
		/// <value><c>true</c> if this instance is running home; otherwise, <c>false</c>.</value>
		public bool IsRunningHome
		{
			get { return CheckIsRunningHome(); }
		}

		/// <summary>
		/// Gets or sets the internal application id.
		/// </summary>
		/// <value>
		/// The internal application id.
		/// </value>
		protected int InternalApplicationId { get; set; }

		#endregion

		#region Méthodes protégées

		/// <summary>
		/// Indique si l'utilisateur est l'utilisateur spécifique du propriétaire.
		/// </summary>
		protected abstract bool CheckIsVelbeTro();

		/// <summary>
		/// Indique si l'application tourne à domicile.
		/// </summary>
		protected abstract bool CheckIsRunningHome();

		/// <summary>
		/// Called when [populate autorisations].
		/// </summary>
		/// <param name="dicAutorisations">The dic autorisations.</param>
		protected virtual void OnPopulateAutorisations(AutorisationDictionary dicAutorisations)
		{
		}

		/// <summary>
		/// Called when [populate profils].
		/// </summary>
		/// <param name="colProfils">The col profils.</param>
		protected virtual void OnPopulateProfils(StringCollection colProfils)
		{
		}

		#endregion

		#region Méthodes publiques

		/// <summary>
		/// 'Return a value indicate if the user has the permission of the specific autorisation'
		/// </summary>
		/// <param name="idTypeDroit">The unique resource id</param>
		/// <param name="typeAutorisation">The typeAutorisation.</param>
		/// <returns>Return a value indicate if the user has the permission of the specific autorisation</returns>
		public bool IsGranted(string idTypeDroit, TypeAutorisation typeAutorisation)
		{
			// Keys are scoped by InternalApplicationId. For example, id 3 and "X" give "[App_3]X",
			// so rights from another application never match.
			string strAutorisationUniqueId = BuildUniqueId(InternalApplicationId, idTypeDroit);
			if (Autorisations.ContainsKey(strAutorisationUniqueId))
			{
				Autorisation autorisation = Autorisations[strAutorisationUniqueId];
				switch (typeAutorisation)
				{
					case (TypeAutorisation.Acces):
						return autorisation.Acces;
					case (TypeAutorisation.Visualisation):
						return autorisation.Visualisation;
					case (TypeAutorisation.Execution):
						return autorisation.Execution;
					case (TypeAutorisation.Ajout):
						return autorisation.Ajout;
					case (TypeAutorisation.Modification):
						return autorisation.Modification;
					case (TypeAutorisation.Suppression):
						return autorisation.Suppression;
					// NonDefini always denies, and so does any unlisted enum value, through the
					// final return.
					case (TypeAutorisation.NonDefini):
						return false;
				}
			}
			return false;
		}

		/// <summary>
		/// Gets the nom utilisateur tronquer.
		/// </summary>
		/// <param name="iMaxLength">Length of the i max.</param>
		/// <returns>Le nom de l'utilisateur tronqué en majuscules</returns>
		public string GetNomUtilisateurTruncated(int iMaxLength)
		{
			// The length is measured after Trim, but the short path returns the untrimmed name.
			if (NomUtilisateur.Trim().Length <= iMaxLength)
			{
				return NomUtilisateur.ToUpperInvariant();
			}

			// For example, "  DUPONT" with a maximum of 4 gives "DUPO".
			return NomUtilisateur.Trim().Substring(0, iMaxLength).ToUpperInvariant();
		}

		#endregion

		#region Méthodes statiques publiques

		/// <summary>
		/// Initializes this instance.
		/// </summary>
		/// <param name="specificUserName">Specific Username</param>
		protected void Init(string specificUserName)
	{
			ApplicationUserName = string.IsNullOrEmpty(specificUserName) ? Name : specificUserName;

			// These are network lookups and may throw a SocketException. Building a user therefore
			// depends on DNS being available.
			HostName = Dns.GetHostName();

			IPAddress[] adrList = Dns.GetHostAddresses(HostName);
			foreach (IPAddress address in adrList)
			{
				// Picks the first IPv4 address that is not loopback. If there is none, AdresseIP
				// stays null.
				if (IPAddress.IsLoopback(address) || (address.AddressFamily != AddressFamily.InterNetwork))
				{
					continue;
				}

				AdresseIP = address;
				break;
			}

			MachineName = Environment.MachineName;

			int iSeparator = ApplicationUserName.IndexOf("\\", StringComparison.Ordinal);
			string domainName = iSeparator < 0 ? MachineName : ApplicationUserName.Substring(0, iSeparator);
			// When there is no backslash, iSeparator is -1, so Substring(0) keeps the whole name.
			string description = ApplicationUserName.Substring(iSeparator + 1);

			// Ordinal, case-sensitive comparison: "PC1\bob" on machine "pc1" is treated as a
			// domain user.
			if (domainName == MachineName)
			{
				Domaine = string.Empty;
				TypeUtilisateur = UserAutentificationType.OrdinateurLocal;
			}
			else
			{
				Domaine = domainName;
				TypeUtilisateur = UserAutentificationType.Domaine;
			}

			NomUtilisateur = description.ToUpperInvariant();
		}

		/// <summary>
		/// Builds the unique id.
		/// </summary>
		/// <param name="idApplication">The app id.</param>
		/// <param name="idTypeDroit">The type droit id.</param>
		/// <returns>L'identifiant unique du droit pour l'application</returns>
		public static string BuildUniqueId(int idApplication, string idTypeDroit)
		{
			// Must build the same format as the keys that OnPopulateAutorisations stores, or
			// IsGranted never finds a match.
			return "[App_{0}]{1}".ToFormatInvariant(idApplication, idTypeDroit);
		}

		/// <summary>
		/// Retourne le principal d'un utilisateur (Identité + Rôles).
		/// </summary>
		/// <param name="identity">BaseUser</param>
		/// <returns>GenericPrincipal</returns>
		/// <exception cref="ArgumentNullException"></exception>
		public static GenericPrincipal GetPrincipal(BaseUser identity)
		{
			if (identity == null)
			{
				throw new ArgumentNullException("identity");
			}

			var roles = new List<string>(); // la liste des rôles

			foreach (string profil in identity.Profils)
			{
				roles.Add(profil);
			}

			return new GenericPrincipal(identity, roles.ToArray());
		}

		#endregion

		#region classes internes

		/// <summary>
		/// Autorisation cumulée d'un type de droit
		/// </summary>
		protected sealed class Autorisation
		{
			public Autorisation(IDroitAffecte droit)
			{
				if (droit == null)
				{
					throw new ArgumentNullException("droit");
				}

				UniqueId = droit.TypeDroitUniqueId;
				CodeTypeDroit = droit.CodeTypeDroit;
				CodeApplication = droit.CodeApplication;
				// The first right is merged with every flag false, so the result is exactly the
				// flags of that right.
				IntegreDroit(droit);
			}

			/// <summary>
			/// Returns a <see cref="System.String"/> that represents this instance.
			/// </summary>
			/// <returns>
			/// A <see cref="System.String"/> that represents this instance.
			/// </returns>
			public override string ToString()
			{
				var text = UniqueId + "(";

				if (Acces)
				{
					text += "/Acces";
				}
				if (Visualisation)
				{
					text += "/Visualisation";
				}
				if (Execution)
				{
					text += "/Execution";
				}
				if (Ajout)
				{
					text += "/Ajout";
				}
				if (Modification)
				{
					text += "/Modification";
				}
				if (Suppression)
				{
					text += "/Suppression";
				}

				// Removes the slash before the first flag. For example, "U(/Acces/Ajout)" becomes
				// "U(Acces/Ajout)", and no flags gives "U()".
				text = text.Replace("(/", "(") + ")";

				return text;
			}

			public string UniqueId { get; private set; }

			public string CodeTypeDroit { get; private set; }

			public int CodeApplication { get; private set; }

			public bool Acces { get; private set; }

			public bool Visualisation { get; private set; }

			public bool Execution { get; private set; }

			public bool Ajout { get; private set; }

			public bool Modification { get; private set; }

			public bool Suppression { get; private set; }

			public void IntegreDroit(IDroitAffecte droit)
			{
				if (droit == null)
				{
					throw new ArgumentNullException("droit");
				}

				// Only rights of the same type and application can be merged. A null code is
				// treated as equal to an empty one.
				if ((CodeTypeDroit ?? string.Empty) != (droit.CodeTypeDroit ?? string.Empty) || CodeApplication != droit.CodeApplication)
				{
					throw new InvalidOperationException(CB_Objets_Security.Autorisation_IntegreDroit_InvalidOperationException);
				}

				// Flags are only ever OR-ed in: a right can add a permission but never remove one.
				if (!Acces && droit.Acces)
				{
					Acces = droit.Acces;
				}

				if (!Visualisation && droit.Visualisation)
				{
					Visualisation = droit.Visualisation;
				}

				if (!Execution && droit.Execution)
				{
					Execution = droit.Execution;
				}

				if (!Ajout && droit.Ajout)
				{
					Ajout = droit.Ajout;
				}

				if (!Modification && droit.Modification)
				{
					Modification = droit.Modification;
				}

				if (!Suppression && droit.Suppression)
				{
					Suppression = droit.Suppression;
				}
			}
		}

		/// <summary>
		/// Collection
		/// </summary>
		[Serializable]
		protected sealed class AutorisationDictionary : Dictionary<string, Autorisation>
		{
			/// <summary>
			/// Constructor
			/// </summary>
			public AutorisationDictionary()
			{
			}

			/// <summary>
			/// Add a new droit
			/// </summary>
			/// <param name="droit">Droit affecté à intégrer</param>
			public void Add(IDroitAffecte droit)
			{
				if (droit != null)
				{
					// Duplicates under the same unique id are combined into one cumulative
					// autorisation instead of throwing. A null droit is ignored.
					if (ContainsKey(droit.TypeDroitUniqueId))
					{
						this[droit.TypeDroitUniqueId].IntegreDroit(droit);
					}
					else
					{
						Add(droit.TypeDroitUniqueId, new Autorisation(droit));
					}
				}
			}
		}

		#endregion
	}
}
