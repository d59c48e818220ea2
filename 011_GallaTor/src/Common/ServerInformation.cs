using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Threading.Tasks;
using GallaTor.Extensions;


/// <summary>
/// This class represents the informations about a server
/// </summary>
namespace GallaTor.Common;

/// <summary>
/// Manage SmtpServer informations
/// </summary>
public class ServerInformation
	{
	/// <summary>
	/// Initializes a new instance of the <see cref="ServerInformation"/> class.
	/// </summary>
	/// <param name="serverName">Name or IP of the Smtp server.</param>
	public ServerInformation (string serverName)
		: this(serverName, 0, false, string.Empty, string.Empty)
		{ }


	/// <summary>
	/// Initializes a new instance of the <see cref="ServerInformation"/> class.
	/// </summary>
	/// <param name="serverName">Name or IP of the Smtp server.</param>
	/// <param name="serverPort">Smtp server port</param>
	public ServerInformation (string serverName, int serverPort)
		: this(serverName, serverPort, false, string.Empty, string.Empty)
		{ }


	/// <summary>
	/// Initializes a new instance of the <see cref="ServerInformation"/> class.
	/// </summary>
	/// <param name="serverName">Name or IP of the Smtp server.</param>
	/// <param name="serverPort">Smtp server port</param>
	/// <param name="useSSL">Does the Smtp server requires a SSL connexion</param>
	public ServerInformation (string serverName, int serverPort, bool useSSL)
		: this(serverName, serverPort, useSSL, string.Empty, string.Empty)
		{ }


	/// <summary>
	/// Initializes a new instance of the <see cref="ServerInformation"/> class.
	/// </summary>
	/// <param name="serverName">Name or IP of the Smtp server.</param>
	/// <param name="serverPort">Smtp server port</param>
	/// <param name="useSSL">Does the Smtp server requires a SSL connexion</param>
	/// <param name="userName">User name to connect to the server (or null if not applicable</param>
	/// <param name="password">Password to connect to the server (or null if not applicable)</param>
	public ServerInformation (string serverName, int serverPort, bool useSSL, string userName, string password)
		{
		ServerNameOrIp = serverName;
		ServerPort = serverPort;
		UseSSL = useSSL;
		UserName = userName;
		Password = password;
		}


	/// <summary>
	/// Gets the remote server name or its IP
	/// </summary>
	public string? ServerNameOrIp { get; private set; }


	/// <summary>
	/// Gets the remote smtp server port
	/// </summary>
	public int ServerPort { get; private set; }


	/// <summary>
	/// Gets a value indicating if transport with remote smtp server use a SSL data stream
	/// </summary>
	public bool UseSSL { get; private set; }


	/// <summary>
	/// Gets the username to use to authenticate to the smtp server, if any (can be null)
	/// </summary>
	public string UserName { get; private set; }


	/// <summary>
	/// Gets the password to use to authenticate to the smtp server, if any (can be null)
	/// </summary>
	public string Password { get; private set; }


	/// <summary>
	/// Gets smtp server full name
	/// </summary>
	public string ServerFullName {
		get {
			// A port of 0 means "no port", so the name is shown without a ":port" suffix.
			if (ServerPort > 0)
				return "{0}:{1}".ToFormatInvariant(ServerNameOrIp, ServerPort);

			return ServerNameOrIp!;
			}
		}


	/// <summary>
	/// Check if smtp server is up
	/// </summary>
	/// <param name="timeOut">Timeout in millis</param>
	/// <returns>True if smtp server is accessible</returns>
	public async Task<bool> CheckAvailabilityAsync (int timeOut)
		{
		if (string.IsNullOrEmpty(ServerNameOrIp))
			return false;

		// Ping must succeed first. A host that does not answer ICMP reports false even if its port
		// is open.
		using (Ping pTest = new())
			if (await pTest.SendPingAsync(ServerNameOrIp, timeOut) is not { Status: IPStatus.Success })
				return false;

		// With port 0 only the ping is checked.
		if (ServerPort == 0)
			return true;

		bool bRetValue;

		using (TcpClient tcp = new())
			{
			bool bCanConnect;

			// Then, tcp
			try
				{
				// timeOut applies only to the ping; this connect uses the client's own timeout.
				await tcp.ConnectAsync(ServerNameOrIp, ServerPort);
				bCanConnect = true;
				}
			catch
				{
				// Any connection failure is reported as false rather than thrown.
				bCanConnect = false;
				}

			bRetValue = bCanConnect;
			}

		return bRetValue;
		}
	} // EoC ServerInformation
