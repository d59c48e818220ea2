/*
 * Read-only user contract grouping identity and contact fields, account and status flags, the time
 * of the last authentication request and the ids of the user's roles.
 */
using System;
using System.Collections.Generic;

namespace GallaTor.Domain.Authorization.Entities
{
    /// <summary>
    /// Model représentant un utilisateur de l'application (basique)
    /// </summary>
    public interface IUser
    {
        StrongIds.UserId Id { get; }

        string Login { get; }

        string Nom { get; }

        string Prenom { get; }

        string NomPrenom { get; }

        string Courriel { get; }

        string Domaine { get; }

        string AccountType { get; }

        bool Active { get; }

        bool IsAdministrator { get; }

        bool IsSystem { get; }

        bool IsDomainUser { get; }

        DateTimeOffset? LastAuthRequest { get; }

        string CdOrganisme { get; }

        /// <summary>
        /// Roles are held as RoleId values, not IRole entities, and consumers see the collection as
        /// read-only.
        /// </summary>
        public IReadOnlyCollection<StrongIds.RoleId> Roles { get; }
    }
}
