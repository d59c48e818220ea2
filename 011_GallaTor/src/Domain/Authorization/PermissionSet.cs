/*
 * Answers whether a user holds a given permission on a resource, looked up either by resource code
 * or by resource id, by scanning a list of permission sets and succeeding as soon as one matching
 * set has the requested flag.
 */
using System.Collections.Generic;
using System.Linq;
using GallaTor.Domain.Authorization.Entities;
using GallaTor.Domain.Authorization.StrongIds;

namespace GallaTor.Domain.Authorization;

/// <summary>
/// Liste complète des autorisations d'un utilisateur, ressource par ressource. Une autorisation est
/// accordée dès qu'un des jeux d'autorisations de la ressource l'accorde.
/// </summary>
public sealed class PermissionSet : IPermissionGranting
{
    private readonly List<IBasePermissionSet> _permissions;

    public PermissionSet(IEnumerable<IBasePermissionSet> permissions)
    {
        // A null sequence yields an empty list, so every query then returns false; duplicate sets
        // are kept and can only add to what is granted.
        _permissions = permissions?.ToList() ?? [];
    }

    /// <inheritdoc />
    public bool IsGranted(string ressourceCode, PermissionType type)
    {
        return _permissions.Any(p => p.RessourceCode == ressourceCode && Grants(p, type));
    }

    /// <inheritdoc />
    public bool IsGranted(RessourceId resId, PermissionType type)
    {
        return _permissions.Any(p => p.RessourceId == resId && Grants(p, type));
    }

    /// <summary>
    /// Maps each permission type to its flag on the set; any other type is never granted.
    /// </summary>
    private static bool Grants(IBasePermissionSet p, PermissionType type) => type switch
    {
        PermissionType.Acces => p.Acces,
        PermissionType.Visualisation => p.Visualisation,
        PermissionType.Execution => p.Execution,
        PermissionType.Ajout => p.Ajout,
        PermissionType.Modification => p.Modification,
        PermissionType.Suppression => p.Suppression,
        PermissionType.Special => p.Special,
        _ => false,
    };
}
