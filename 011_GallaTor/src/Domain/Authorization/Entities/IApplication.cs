/// <summary>
/// Provides behaviors defining applications
/// </summary>
namespace GallaTor.Domain.Authorization.Entities;

using GallaTor.Domain.Authorization.StrongIds;

/// <summary>
/// Behaviors of applications
/// </summary>
public interface IApplication
	{
	/// <summary>
	/// Id of the application
	/// </summary>
	ApplicationId Id { get; }

	/// <summary>
	/// Code of the application
	/// </summary>
	string Code { get; }

	/// <summary>
	/// Name of the application
	/// </summary>
	string Nom { get; }
	}
