/// <summary>
/// Provides database services settings
/// </summary>
namespace GallaTor.Data;

/// <summary>
/// Defines behaviors for database services settings
/// </summary>
public interface IDbSettingsStore
	{
	/// <summary>
	/// Store database settings
	/// </summary>
	/// <param name="dbId">Database reference</param>
	/// <param name="dbSettings">Database settings</param>
	void StoreDbSettings (DBId dbId, IDbSettings dbSettings);

	/// <summary>
	/// Get database settings
	/// </summary>
	/// <param name="dbId">Database reference</param>
	/// <returns>Retrieved database settings</returns>
	IDbSettings RetrieveDbSettings (DBId dbId);
	}
