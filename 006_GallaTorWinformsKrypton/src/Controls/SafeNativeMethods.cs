/*
 * Declares user32 P/Invoke entry points as static methods: VkKeyScan maps a character to its
 * virtual-key code and shift state, and SendMessage sends a window message.
 */
using System;
using System.Runtime.InteropServices;

namespace GallaTor.Winforms.Krypton.Controls
{
	/// <summary>
	/// Provides access to native methods.
	/// </summary>
	internal class SafeNativeMethods
	{

		/// <summary>
		/// The private constructor stops the class from being instantiated.
		/// </summary>
		private SafeNativeMethods()
		{
		}

		[DllImport("USER32.DLL", CharSet = CharSet.Auto)]
		public static extern short VkKeyScan(char key);

		[DllImport("USER32.DLL", CharSet = CharSet.Auto)]
		public static extern System.IntPtr SendMessage(System.IntPtr hWnd, int msg, System.IntPtr wParam, System.IntPtr lParam);
	}
}
