namespace GallaTor.Core
{
	/// <summary>
	/// Index des informations demandées à GetDeviceCaps (valeurs de wingdi.h).
	/// </summary>
	internal enum DeviceCap
	{
		/// <summary>Largeur logique de l'écran en pixels</summary>
		HORZRES = 8,

		/// <summary>Hauteur logique de l'écran en pixels</summary>
		VERTRES = 10,

		/// <summary>Hauteur physique du bureau en pixels</summary>
		DESKTOPVERTRES = 117,

		/// <summary>Largeur physique du bureau en pixels</summary>
		DESKTOPHORZRES = 118
	}
}
