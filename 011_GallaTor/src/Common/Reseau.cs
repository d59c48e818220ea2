using System;
using System.Net.NetworkInformation;


/// <summary>
/// Provides network utility methods
/// </summary>
namespace GallaTor.Common;

/// <summary>
/// This class provides some utility methods about network
/// </summary>
public static class Reseau
	{
	/// <summary>
	/// Ping the specified machine name and verify if it is reachable.
	/// </summary>
	/// <param name="machineName">NetBios name or IP address to ping.</param>
	/// <returns>True if success, False otherwise.</returns>
	public static bool PingTest (string machineName)
		{
		if (string.IsNullOrEmpty(machineName))
			return false;

		using (Ping pingSender = new())
			try
				{
				// The timeout is fixed at 2000 ms.
				PingReply reply = pingSender.Send(machineName, 2000);
				return reply.Status == IPStatus.Success;
				}
			catch (ArgumentNullException)
				{
				// Each listed exception is turned into false, so callers only get a yes or no
				// answer. Exceptions not listed here still propagate.
				return false;
				}
			catch (ArgumentOutOfRangeException)
				{
				return false;
				}
			catch (PingException)
				{
				return false;
				}
			catch (ObjectDisposedException)
				{
				return false;
				}
			catch (InvalidOperationException)
				{
				return false;
				}
		}
	}
