/// <summary>
/// Provides behaviors of permission set, set of permissions on a resource
/// </summary>
namespace GallaTor.Domain.Authorization.Entities;

using GallaTor.Domain.Authorization.StrongIds;

/// <summary>
/// Define behaviors of basic permission set
/// </summary>
public interface IBasePermissionSet
	{
	/// <summary>
	/// Resource id
	/// </summary>
	RessourceId RessourceId { get; }

	/// <summary>
	/// Resource code
	/// </summary>
	string RessourceCode { get; }

	/// <summary>
	/// Access
	/// </summary>
	bool Acces { get; }

	/// <summary>
	/// Visualization
	/// </summary>
	bool Visualisation { get; }

	/// <summary>
	/// Execution
	/// </summary>
	bool Execution { get; }

	/// <summary>
	/// Add new
	/// </summary>
	bool Ajout { get; }

	/// <summary>
	/// Modify and update
	/// </summary>
	bool Modification { get; }

	/// <summary>
	/// Delete
	/// </summary>
	bool Suppression { get; }

	/// <summary>
	/// Special param
	/// </summary>
	bool Special { get; }
	}

/// <summary>
/// Behaviors of object permission sets
/// </summary>
public interface IPermissionSet : IBasePermissionSet
	{
	/// <summary>
	/// Id of the permission set
	/// </summary>
	PermissionId Id { get; }

	/// <summary>
	/// Role id
	/// </summary>
	RoleId RoleId { get; }
	}
