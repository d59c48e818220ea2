/// <summary>
/// Provides enumeration for permission types
/// </summary>
namespace GallaTor.Domain.Authorization;

/// <summary>
/// Types of permission for requester on ressource
/// </summary>
public enum PermissionType
	{
	/// <summary>
	/// Indefinite type
	/// </summary>
	NonDefini = 0,
	/// <summary>
	/// Access
	/// </summary>
	Acces = 1,
	/// <summary>
	/// Visualization
	/// </summary>
	Visualisation = 2,
	/// <summary>
	/// Execution
	/// </summary>
	Execution = 3,
	/// <summary>
	/// Addition
	/// </summary>
	Ajout = 4,
	/// <summary>
	/// Modification
	/// </summary>
	Modification = 5,
	/// <summary>
	/// Suppression
	/// </summary>
	Suppression = 6,
	/// <summary>
	/// Special
	/// </summary>
	Special = 7
	}
