using System;
using System.Collections.Generic;
using System.Net;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Text;
using GallaTor.Extensions;


/// <summary>
/// Provide informations on the machine which is running the application
/// </summary>
namespace GallaTor.Config;

/// <summary>
/// Holds informations on the current machine
/// </summary>
public class MachineInfo : IMachineInfo
	{
	/// <summary>
	/// Initializes a new instance of MachineInfo
	/// </summary>
	public MachineInfo ()
		{
		// Domain name
		DomainName = IPGlobalProperties.GetIPGlobalProperties().DomainName;

		// Machine name
		Name = Dns.GetHostName();

		// With no domain the short name is also the FQDN. Example: a host "srv01.corp.local" in
		// domain "corp.local" keeps that as FqdName and gets Name "srv01".
		if (string.IsNullOrEmpty(DomainName))
			FqdName = Name;
		else if (Name.EndsWith(DomainName, StringComparison.Ordinal))
			{
			// Fully qualified domain name
			FqdName = Name;

			// Remove the domain name part
			Name = Name.Replace("." + DomainName, string.Empty);
			}
		else
			FqdName = Name + "." + DomainName;

		// IP adresses
		IPHostEntry ipEntry = Dns.GetHostEntry(Dns.GetHostName());
		// The lists are built once here, so the properties show addresses as they were at
		// construction time.
		List<IPAddress> lstIpv4 = [];
		List<IPAddress> lstIpv6 = [];

		// Only IPv4 and IPv6 addresses are kept; other address families are ignored.
		foreach (IPAddress ip in ipEntry.AddressList)
			{
			if (ip.AddressFamily == AddressFamily.InterNetwork)
				lstIpv4.Add(ip);

			if (ip.AddressFamily == AddressFamily.InterNetworkV6)
				lstIpv6.Add(ip);
			}

		Ipv4Address = lstIpv4;
		Ipv6Address = lstIpv6;
		}


	/// <summary>
	/// Gets the machine name, without domain name
	/// </summary>
	public string Name { get; private set; }


	/// <summary>
	/// Gets the name of domain in which the machine belongs
	/// </summary>
	public string DomainName { get; private set; }


	/// <summary>
	/// Gets the fully qualified domain name
	/// </summary>
	public string FqdName { get; private set; }


	/// <summary>
	/// Gets the ipv4 addresses of the machine
	/// </summary>
	public IEnumerable<IPAddress> Ipv4Address { get; private set; }


	/// <summary>
	/// Gets the ipv6 addresses of the machine
	/// </summary>
	public IEnumerable<IPAddress> Ipv6Address { get; private set; }


	/// <summary>
	/// Gets a string containing all the machine informations
	/// </summary>
	public string AllPropertiesMessage => BuildAllPropertiesMessage();


	/// <summary>
	/// Build the string describing all the properties of the class
	/// </summary>
	/// <returns>String describing all the machine properties</returns>
	protected virtual string BuildAllPropertiesMessage ()
		{
		StringBuilder sb = new();
		sb.AppendLine("Name : {0}".ToFormatInvariant(Name));
		sb.AppendLine("DomainName : {0}".ToFormatInvariant(DomainName));
		sb.AppendLine("FqdName : {0}".ToFormatInvariant(FqdName));
		sb.AppendLine();

		sb.AppendLine("Ipv4Address : {0}".ToFormatInvariant(IPAddressListToString(Ipv4Address)));
		sb.AppendLine("Ipv6Address : {0}".ToFormatInvariant(IPAddressListToString(Ipv6Address)));

		sb.AppendLine();
		return sb.ToString();
		}


	/// <summary>
	/// Get the string description of the specified IP adresses collection
	/// </summary>
	/// <param name="ipAdresses">Collection of IP adresses to log</param>
	/// <returns>String describing the IPAdresses collection</returns>
	private static string IPAddressListToString (IEnumerable<IPAddress> ipAdresses)
		{
		// 14 is the width of "Ipv4Address : " (and of "Ipv6Address : "), so extra addresses line
		// up under the first one.
		const int margin = 14;
		StringBuilder sb = new();
		int numAdr = 0;

		foreach (IPAddress ip in ipAdresses)
			{
			numAdr++;

			// A line break goes before every address except the first, so the result has no
			// trailing newline. An empty collection gives an empty string.
			if (numAdr > 1)
				{
				sb.AppendLine();
				sb.Append(new string(' ', margin));
				}

			sb.Append(ip.ToString());
			}

		return sb.ToString();
		}
	}
