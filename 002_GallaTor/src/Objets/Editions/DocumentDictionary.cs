using System;
using System.Collections.Generic;

using GallaTor.Objets.Core;

namespace GallaTor.Objets.Editions
{
    /// <summary>
    /// Dictionnaire des documents générés pour les publipostages
    /// </summary>
    /// <typeparam name="TEntity">Type de l'objet métier des documents générés</typeparam>
    [Serializable()]
    public sealed class DocumentDictionary<TEntity> : Dictionary<Guid, BaseDocument<TEntity>>
        where TEntity : BaseEntity
    {
        /// <summary>
        /// Constructeur par défaut
        /// </summary>
        public DocumentDictionary()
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
        private DocumentDictionary(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        { }

        /// <summary>
        /// Ajoute un element au dictionnaire
        /// </summary>
        /// <param name="doc">le document à ajouter</param>
        public void Add(BaseDocument<TEntity> doc)
        {
            // A null document is rejected here, before its DocumentId is read, so the caller gets
            // ArgumentNullException naming the parameter rather than a NullReferenceException.
            if (doc == null) { throw new ArgumentNullException("doc"); }

            // The key is taken from the document itself, so it always matches DocumentId. Adding a
            // second document with the same DocumentId throws ArgumentException from
            // Dictionary.Add, and the first entry stays as it was.
            base.Add(doc.DocumentId, doc);
        }
    }
}
