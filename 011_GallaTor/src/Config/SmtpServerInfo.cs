/// <summary>
/// Provides informations about SMTP relay server
/// </summary>
namespace GallaTor.Config;

/// <summary>
/// Smtp relay informations
/// </summary>
public sealed class SmtpServerInfo
	{
	/// <summary>
	/// Initializes a new instance of SmtpServerInfo
	/// </summary>
	/// <param name="smtpServer">SMTP server</param>
	/// <param name="smtpServerPort">SMTP server port</param>
	/// <param name="useSSL">Does the server require a SSL connexion</param>
	public SmtpServerInfo (string smtpServer, int smtpServerPort, bool useSSL)
		: this(smtpServer, smtpServerPort, useSSL, string.Empty, string.Empty)
		{ }


	/// <summary>
	/// Initializes a new instance of SmtpServerInfo
	/// </summary>
	/// <param name="smtpServer">SMTP server</param>
	/// <param name="smtpServerPort">SMTP server port</param>
	/// <param name="useSSL">Does the server require a SSL connexion</param>
	/// <param name="username">Username to use to authenticate to the remote SMTP server</param>
	/// <param name="password">Password to use to authenticate to the remote SMTP server</param>
	public SmtpServerInfo (string smtpServer, int smtpServerPort, bool useSSL, string username, string password)
		{
		// Values are stored as given, with no checks. The three-argument constructor passes empty
		// strings for the credentials, not null.
		SmtpServer = smtpServer;
		SmtpServerPort = smtpServerPort;
		UseSSL = useSSL;
		Username = username;
		Password = password;
		}


	/// <summary>
	/// Gets the remote SMTP server
	/// </summary>
	public string SmtpServer { get; }


	/// <summary>
	/// Gets the remote SMTP server port
	/// </summary>
	public int SmtpServerPort { get; }


	/// <summary>
	/// Gets a value indicating if transport with remote SMTP server use a SSL data stream
	/// </summary>
	public bool UseSSL { get; }


	/// <summary>
	/// Gets the username to use to authenticate to the remote SMTP server, if any (can be null)
	/// </summary>
	public string Username { get; }


	/// <summary>
	/// Gets the password to use to authenticate to the remote SMTP server, if any (can be null)
	/// </summary>
	public string Password { get; }
	}
