/*
 * Event data carrying one TEntity to handlers; the value is set once at construction and is
 * read-only afterwards.
 */
using System;

using GallaTor.Objets.Core;

namespace GallaTor.Objets.Editions
{
    public sealed class EntityEventArgs<TEntity> : EventArgs where TEntity : IEntity
    {
        public EntityEventArgs(TEntity current)
        {
            // No null check here, so a null entity is stored as given.
            this.Current = current;
        }

        /// <summary>
        /// Objet en cours de traitement
        /// </summary>
        public TEntity Current
        {
            get;
            private set;
        }
    }
}
