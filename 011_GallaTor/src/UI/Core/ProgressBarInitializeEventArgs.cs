using System;

namespace GallaTor.UI.Core
{
	/// <summary>
	/// Arg pour l'initialization de la progressBar
	/// </summary>
	public sealed class ProgressBarInitializeEventArgs : EventArgs
	{
		/// <summary>
		/// Constructeur
		/// </summary>
		/// <param name="iMaximum">Maximum de la progressBar</param>
		public ProgressBarInitializeEventArgs(int iMaximum)
		{
			// Stored as given. No range check is made, so zero or a negative value reaches the
			// handler unchanged.
			Maximum = iMaximum;
		}

		/// <summary>
		/// Maximum de la barre de progression 
		/// </summary>
		public int Maximum { get; private set; }
	}
}
