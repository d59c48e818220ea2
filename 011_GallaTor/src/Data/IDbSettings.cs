using GallaTor.Data.Common;
using GallaTor.Hosting;


/// <summary>
/// Provides Database services settings
/// </summary>
namespace GallaTor.Data;

/// <summary>
/// Holds global Db connections settings
/// </summary>
public interface IDbSettings : IApplicationSettings
	{
	/// <summary>
	/// Gets the DatabaseType
	/// </summary>
	DatabaseTypeEnum DatabaseType { get; }
	}
