using System;
using GallaTor.Config;
using Microsoft.Win32;

namespace GallaTor.Common
{
	/// <summary>
	/// Informations sur le système d'exploitation du poste.
	/// </summary>
	public static class OSVersionInfo
	{
		private const string WindowsNtKey = @"SOFTWARE\Microsoft\Windows NT\CurrentVersion";

		/// <summary>
		/// Nom du produit inscrit dans le registre ; à défaut, la plateforme.
		/// </summary>
		public static string Name
			=> RegistreWindows.RegistryGetValue(RegistryHive.LocalMachine, WindowsNtKey, "ProductName")?.ToString()
			   ?? Environment.OSVersion.Platform.ToString();

		/// <summary>
		/// Édition inscrite dans le registre ; à défaut, une chaîne vide.
		/// </summary>
		public static string Edition
			=> RegistreWindows.RegistryGetValue(RegistryHive.LocalMachine, WindowsNtKey, "EditionID")?.ToString() ?? string.Empty;

		public static string ServicePack => Environment.OSVersion.ServicePack;

		public static string VersionString => Environment.OSVersion.Version.ToString();

		public static SoftwareArchitecture OSBits
			=> Environment.Is64BitOperatingSystem ? SoftwareArchitecture.Bit64 : SoftwareArchitecture.Bit32;
	}
}
