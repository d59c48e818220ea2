using System;
using System.Runtime.InteropServices;

namespace GallaTor.Core
{
	/// <summary>
	/// Provides access to native methods.
	/// </summary>
	internal class SafeNativeMethods
	{

		/// <summary>
		/// The private constructor prevents instances; this class only holds static native calls.
		/// </summary>
		private SafeNativeMethods()
		{
		}

		/// <summary>
		/// GetDeviceCaps de gdi32 sous Windows ; ailleurs (Mono), le stand-in Gdi32 qui lit l'écran principal.
		/// </summary>
		public static int GetDeviceCaps(IntPtr hdc, int nIndex)
		{
			return Environment.OSVersion.Platform == PlatformID.Win32NT
				? NativeGetDeviceCaps(hdc, nIndex)
				: Gdi32.NativeMethods.GetDeviceCaps(hdc, nIndex);
		}

		[DllImport("gdi32.dll", EntryPoint = "GetDeviceCaps")]
		private static extern int NativeGetDeviceCaps(IntPtr hdc, int nIndex);
	}
}
