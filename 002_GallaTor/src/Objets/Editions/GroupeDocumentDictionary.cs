using System;
using System.Collections.Generic;
using GallaTor.Objets.Core;

namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Dictionnaires des groupes de documents du publipostage
    /// </summary>
    /// <typeparam name="TEntity"></typeparam>
    [Serializable()]
    public sealed class GroupeDocumentDictionary<TEntity> : Dictionary<Guid, BaseGroupeDocument<TEntity>>
         where TEntity : BaseEntity
    {
        /// <summary>
        /// Constructeur par défaut
        /// </summary>
        public GroupeDocumentDictionary()
            : base()
        { }

        /// <summary>
        /// Contructeur spécifique à la sérialisation/désérialisation d'instances
        /// </summary>
        /// <param name="info">informations de (dé)sérialisation</param>
        /// <param name="context">contexte de (dé)sérialisation</param>
        /// <remarks>
        /// Nécessaire à la sérialisabilité de la classe
        /// </remarks>
        private GroupeDocumentDictionary(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        { }

        /// <summary>
        /// Ajoute un element au dictionnaire
        /// </summary>
        /// <param name="group">le groupe de documents à ajouter</param>
        public void Add(BaseGroupeDocument<TEntity> group)
        {
            // A null group is rejected before its GroupId is read.
            if (group == null) { throw new ArgumentNullException("group"); }

            // The key always equals the group's GroupId. A duplicate GroupId throws
            // ArgumentNullException's sibling ArgumentException and leaves the existing group in
            // place.
            base.Add(group.GroupId, group);
        }
    }
}
