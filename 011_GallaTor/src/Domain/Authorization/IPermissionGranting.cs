/// <summary>
/// Defines behaviors expected from a permission design pattern implementation
/// </summary>
namespace GallaTor.Domain.Authorization;

using GallaTor.Domain.Authorization.StrongIds;

/// <summary>
/// Behaviors of permission pattern
/// </summary>
public interface IPermissionGranting
	{
	/// <summary>
	/// Can the requester use a ressource on this permission type
	/// </summary>
	/// <param name="ressourceCode">Ressource code</param>
	/// <param name="type">Type of permission</param>
	/// <returns>True if granted</returns>
	bool IsGranted (string ressourceCode, PermissionType type);

	/// <summary>
	/// Can the requester use a ressource on this permission type
	/// </summary>
	/// <param name="resId">Id of the ressource</param>
	/// <param name="type">Type of permission</param>
	/// <returns>True if granted</returns>
	bool IsGranted (RessourceId resId, PermissionType type);
	}
