/*
 * Read-only view of a role: strongly typed id, owning application, code and description.
 */
using System;

namespace GallaTor.Domain.Authorization.Entities
{
    public interface IRole
    {
        StrongIds.RoleId Id { get; }
        StrongIds.ApplicationId ApplicationId { get; }
        string Code { get; }
        string Description { get; }
    }
}
