using GallaTor.Domain.StrongIds;

namespace GallaTor.Domain.Authorization.StrongIds;

/// <summary>
/// Identifiant fortement typé d'une application.
/// </summary>
public sealed class ApplicationId : Int32Key<ApplicationId>
{
    public ApplicationId(int value) : base(value) { }

    public ApplicationId() { }
}

/// <summary>
/// Identifiant fortement typé d'une ressource.
/// </summary>
public sealed class RessourceId : Int32Key<RessourceId>
{
    public RessourceId(int value) : base(value) { }

    public RessourceId() { }
}

/// <summary>
/// Identifiant fortement typé d'un jeu d'autorisations.
/// </summary>
public sealed class PermissionId : Int32Key<PermissionId>
{
    public PermissionId(int value) : base(value) { }

    public PermissionId() { }
}

/// <summary>
/// Identifiant fortement typé d'un rôle.
/// </summary>
public sealed class RoleId : Int32Key<RoleId>
{
    public RoleId(int value) : base(value) { }

    public RoleId() { }
}

/// <summary>
/// Identifiant fortement typé d'un utilisateur.
/// </summary>
public sealed class UserId : Int32Key<UserId>
{
    public UserId(int value) : base(value) { }

    public UserId() { }
}
