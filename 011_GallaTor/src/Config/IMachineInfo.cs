using System.Collections.Generic;
using System.Net;


/// <summary>
/// Provides behaviors describing the machine which is running the application
/// </summary>
namespace GallaTor.Config;

/// <summary>
/// Informations on the current machine
/// </summary>
public interface IMachineInfo
	{
	/// <summary>
	/// Gets a string containing all the machine informations
	/// </summary>
	string AllPropertiesMessage { get; }


	/// <summary>
	/// Gets the name of domain in which the machine belongs
	/// </summary>
	string DomainName { get; }


	/// <summary>
	/// Gets the fully qualified domain name
	/// </summary>
	string FqdName { get; }


	/// <summary>
	/// Gets the ipv4 addresses of the machine
	/// </summary>
	IEnumerable<IPAddress> Ipv4Address { get; }


	/// <summary>
	/// Gets the ipv6 addresses of the machine
	/// </summary>
	IEnumerable<IPAddress> Ipv6Address { get; }


	/// <summary>
	/// Gets the machine name, without domain name
	/// </summary>
	string Name { get; }
	}
