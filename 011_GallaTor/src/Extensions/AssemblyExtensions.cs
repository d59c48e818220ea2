using System.IO.Abstractions;
using System.Reflection;

namespace GallaTor.Extensions
{
	/// <summary>
	/// Diverses méthodes d'extentions sur les assemblys Net.
	/// </summary>
	public static class AssemblyExtensions
	{
		/// <summary>
		/// Extrait le numéro de version d'un assembly.
		/// </summary>
		/// <param name="ass">L'assembly.</param>
		/// <returns>Un objet <see cref="Version"/>.</returns>
		public static Version? ToVersion(this Assembly ass)
		{
			if (ass == null)
			{
				return null;
			}

			var str = ass.FullName;
			if (str == null)
			{
				return null;
			}

			// The +8 skips the length of "Version=". If the marker is missing, IndexOf returns -1,
			// the offset becomes 7, and the parse works on the wrong text.
			var ptr = str.IndexOf("Version=", StringComparison.Ordinal) + 8;
			var str2 = str[ptr..];
			ptr = str2.IndexOf(',');
			str2 = str2[..ptr];
			return new Version(str2);
		}

		/// <summary>
		/// Lit une ressource dans un assembly.
		/// </summary>
		/// <param name="ass">L'assembly.</param>
		/// <param name="ressourceName">Le nom de la ressource.</param>
		/// <returns>Un flux.</returns>
		/// <exception cref="ArgumentNullException">Si l'un des arguments vaut NULL.</exception>
		/// <exception cref="FileNotFoundException">Si le fichier n'a pas été trouvé.</exception>
		public static Stream? GiveRessourceFile(this Assembly ass, string ressourceName)
		{
			// A null assembly returns null instead of throwing, but a null name throws. Callers
			// must handle both.
			if (ass == null)
			{
				return null;
			}

			if (ressourceName == null)
			{
				throw new ArgumentNullException(nameof(ressourceName));
			}

			var assName = ass.FullName ?? "Unknown";

			var fileStream = ass.GetManifestResourceStream(ressourceName);
			// When the resource does not exist, the method throws instead of returning null.
			return fileStream ?? throw new FileNotFoundException(CB_Extensions.GiveRessourceFile_FileNotFoundException.ToFormatInvariant(ressourceName, assName));
		}

		/// <summary>
		/// Extrait le nom d'un assembly.
		/// </summary>
		/// <param name="assembly">L'assembly.</param>
		/// <returns>Le nom de l'assembly.</returns>
		public static string GetCompactName(this Assembly assembly)
		{
			return GetCompactName(assembly, false);
		}

		/// <summary>
		/// Extrait le nom d'un assembly.
		/// </summary>
		/// <param name="assembly">L'assembly.</param>
		/// <param name="withVersion">Retourne avec le numéro de la version ?</param>
		/// <returns>Le nom de l'assembly.</returns>
		public static string GetCompactName(this Assembly assembly, bool withVersion)
		{
			if (assembly == null)
			{
				throw new ArgumentNullException(nameof(assembly));
			}

			return !withVersion ? assembly.ManifestModule.Name : $"{assembly.ManifestModule.Name} [{assembly.ToVersion()}]";
		}

		/// <summary>
		/// Retourne la liste des assemblys dans le même répertoire que l'assembly appelant.
		/// </summary>
		/// <param name="callingAssembly">L'assembly appelant, par défaut, l'assembly appelant.</param>
		/// <param name="filters">Un filtre optionnel de type '*.*'.</param>
		/// <returns>Une liste d'assemblys.</returns>
		public static IEnumerable<Assembly> GetSameDirectoryAssemblies(this Assembly callingAssembly, params string[] filters)
		{
			if (callingAssembly == null)
			{
				throw new ArgumentNullException(nameof(callingAssembly));
			}

			if (filters.Length == 0)
			{
				// With no filters, "*.*" is used. Each filter is a DirectoryInfo.GetFiles search
				// pattern, not a regex.
				filters = [.. filters, "*.*"];
			}
			var fileSystem = new FileSystem();

			// Location is an empty string for assemblies loaded from bytes or single-file bundles,
			// so the directory cannot be resolved from that path.
			var dir = fileSystem.FileInfo.New(callingAssembly.Location).Directory;

			// The keys are full paths, so a file matched by several filters is loaded only once.
			var assemblies = new Dictionary<string, Assembly>();
			if (dir != null)
			{
				foreach (var filter in filters)
				{
					var files = dir.GetFiles(filter);

					foreach (var file in files)
					{
						if (!assemblies.ContainsKey(file.FullName))
						{
							try
							{
								// LoadFrom loads every matching file, including ones already
								// loaded in another context. Only BadImageFormatException is
								// caught; other load failures propagate.
								assemblies.Add(file.FullName, Assembly.LoadFrom(file.FullName));
							}
							catch (BadImageFormatException)
							{
								// Le fichier n'est pas un assembly .NET : il est ignoré.
							}
						}
					}
				}
			}

			return assemblies.Values;
		}

		/// <summary>
		/// Découvre les classes donnée en paramètre.
		/// </summary>
		/// <typeparam name="T">La classe de base à chercher.</typeparam>
		/// <param name="assembly">Une instance d'assembly.</param>
		/// <returns>Une liste de types.</returns>
		public static IEnumerable<Type> DiscoverClasses<T>(this Assembly assembly)
		{
			// The result is lazy. GetTypes runs when the sequence is enumerated, and abstract
			// classes are included.
			return assembly.GetTypes().Where(p => p.IsClass && p.IsAssignableTo(typeof(T)));
		}

		/// <summary>
		/// Découvre les types assignables au type donné en paramètre.
		/// </summary>
		/// <typeparam name="T">Le type de base à chercher.</typeparam>
		/// <param name="assembly">Une instance d'assembly.</param>
		/// <returns>Une liste de types.</returns>
		public static IEnumerable<Type> DiscoverTypes<T>(this Assembly assembly)
		{
			// Unlike DiscoverClasses, this also returns interfaces, structs and T itself.
			return assembly.GetTypes().Where(p => p.IsAssignableTo(typeof(T)));
		}
	}
}
