using System;

namespace GallaTor.UI.Core
{
	/// <summary>
	/// Arg pour l'indication de la valeur de la barre de progression
	/// </summary>
	public sealed class ProgressBarSetValueEventArgs : EventArgs
	{
		/// <summary>
		/// Constructeur
		/// </summary>
		/// <param name="iValeur">Valeur de la progressBar</param>
		public ProgressBarSetValueEventArgs(int iValeur)
		{
			// Not compared with any maximum here. Keeping the value within range is left to the
			// receiver.
			Valeur = iValeur;
		}

		/// <summary>
		/// Valeur de la progressbar
		/// </summary>
		public int Valeur { get; private set; }
	}
}
