/*
 * Read-only view of a resource: strongly typed id, owning application, code and label.
 */
using System;

namespace GallaTor.Domain.Authorization.Entities
{
    public interface IRessource
    {
        StrongIds.RessourceId Id { get; }
        StrongIds.ApplicationId ApplicationId { get; }
        string Code { get; }
        string Libelle { get; }
    }
}
