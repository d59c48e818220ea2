using System;
using GallaTor.Common;
using GallaTor.Domain.Authorization;
using GallaTor.Domain.Authorization.Entities;
using GallaTor.Domain.Authorization.StrongIds;
using ApplicationId = GallaTor.Domain.Authorization.StrongIds.ApplicationId;

namespace GallaTor.Hosting;

/// <summary>
/// Type de base pour représenter un contexte de l'application.
/// </summary>
/// <typeparam name="TContext">Type du contexte concret.</typeparam>
/// <typeparam name="TUser">Type de l'utilisateur.</typeparam>
public abstract class BaseAppContext<TContext, TUser> : IPermissionGranting
    where TContext : class
    where TUser : class, IUser
{
    /// <summary>
    /// The static constructor runs once per closed generic type, so each TContext gets a single
    /// shared Current instance built through its parameterless constructor.
    /// </summary>
    static BaseAppContext()
    {
        // TContext needs a public parameterless constructor; otherwise the first access to the
        // type throws a TypeInitializationException.
        Current = Activator.CreateInstance<TContext>();
    }

    /// <summary>
    /// Ctor par défaut protected.
    /// </summary>
    protected BaseAppContext()
    {

    }

    /// <summary>
    /// Instance courante du type <typeparamref name="TContext"/>.
    /// </summary>
    public static TContext Current { get; private set; }

    /// <summary>
    /// Utilisateur courant
    /// </summary>
    public TUser User { get; private set; }

    /// <summary>
    /// Spécifie s'il s'agit bien du compte de l'utilisateur courant, ou si c'est un compte
    /// spécial. Il n'y a pas de compte spécial en mode production.
    /// </summary>
    public bool IsRealUser { get; private set; }

    /// <summary>
    /// Fournie l'identifiant de l'application courante.
    /// </summary>
    public ApplicationId CurrentApplicationId { get; protected set; }

    /// <summary>
    /// Informations du serveur d'API.
    /// </summary>
    public ServerInformation ApiServer { get; protected set; }

    /// <summary>
    /// Informations du serveur de base de données.
    /// </summary>
    public ServerInformation DatabaseServer { get; protected set; }

    /// <summary>
    /// Vérifie que l'utilisateur courant à accès à une ressource donnée.
    /// </summary>
    /// <param name="ressourceCode">Code de la ressource à tester.</param>
    /// <param name="type">Niveau d'autorisation attendu.</param>
    /// <returns>True si l'autorisation est accordée, sinon false.</returns>
    public bool IsGranted(string ressourceCode, PermissionType type)
    {
        // Before SetUser is called every permission check returns false.
        return _userPermissions is null ? false : _userPermissions.IsGranted(ressourceCode, type);
    }

    /// <summary>
    /// Vérifie que l'utilisateur courant à accès à une ressource donnée.
    /// </summary>
    /// <param name="resId">Id de la ressource à tester.</param>
    /// <param name="type">Niveau d'autorisation attendu.</param>
    /// <returns>True si l'autorisation est accordée, sinon false.</returns>
    public bool IsGranted(RessourceId resId, PermissionType type)
    {
        return _userPermissions is null ? false : _userPermissions.IsGranted(resId, type);
    }

    /// <summary>
    /// Permet de mettre à jour les données utilisateur de ce context.
    /// </summary>
    /// <param name="user">Utilisateur à mettre en place.</param>
    /// <param name="permissionSet">Liste complète des autorisations de l'utilisateur.</param>
    /// <param name="isRealUser">
    /// Spécifie s'il s'agit bien du compte de l'utilisateur courant, ou si c'est un compte
    /// spécial. Il n'y a pas de compte spécial en mode production.
    /// </param>
    protected void SetUser(TUser user, PermissionSet permissionSet, bool isRealUser)
    {
        // User, permissions and IsRealUser are replaced together so that checks always refer to
        // the user most recently set.
        User = user;
        _userPermissions = permissionSet;
        IsRealUser = isRealUser;
    }

    private PermissionSet _userPermissions;
}
