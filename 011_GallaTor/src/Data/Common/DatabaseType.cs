/// <summary>
/// Provides enumeration for database types
/// </summary>
namespace GallaTor.Data.Common;

/// <summary>
/// Defines available database types
/// </summary>
public enum DatabaseTypeEnum
	{
	/// <summary>
	/// Indefinite type of database
	/// </summary>
	NonDefini,

	/// <summary>
	/// Microsoft SQL Server Database
	/// </summary>
	SqlServer,

	/// <summary>
	/// Microsoft OLE DB Database
	/// </summary>
	OleDB,

	/// <summary>
	/// Microsoft ODBC Database
	/// </summary>
	ODBC,

	/// <summary>
	/// Microsoft SQL Server Compact (file based databases) - Also called SqlServerCE/mdf
	/// </summary>
	SqlServerCompact,

	/// <summary>
	/// Oracle Database
	/// </summary>
	Oracle,

	/// <summary>
	/// MySQL Database
	/// </summary>
	MySql,

	/// <summary>
	/// PostgreSql Database
	/// </summary>
	PostgreSql,

	/// <summary>
	/// Microsoft SQL Server Cloud Database
	/// </summary>
	SqlServerAzure,

	/// <summary>
	/// Sybase Database
	/// </summary>
	Sybase
	}
