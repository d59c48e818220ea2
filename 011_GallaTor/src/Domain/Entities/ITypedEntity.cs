using System;

namespace GallaTor.Domain.Entities
{
    /// <summary>
    /// Interface standard pour les entités typées
    /// </summary>
    public interface ITypedEntity<TId, TEntity> : IEquatable<TEntity>, IEntity
          where TId : class, IEntityKey
          where TEntity : class, IEntity
    {
        /// <summary>
        /// The key is always a reference type that implements IEntityKey.
        /// </summary>
        TId Id { get; }
    }
}
