using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using GallaTor.Objets.Core;

namespace GallaTor.Objets.References
{
    /// <summary>
    ///   Représente une collection d'entités du type <see cref="Annee" />.
    /// </summary>
    [Serializable]
    public sealed class AnneeCollection : BaseGenericCollection<Annee>
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="AnneeCollection"/> class.
        /// </summary>
        /// <param name="info">The info.</param>
        /// <param name="context">The context.</param>
        private AnneeCollection(SerializationInfo info, StreamingContext context) : base(info, context) { }
        [System.Security.SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context) { base.GetObjectData(info, context); }

        /// <summary>
        ///   Initializes a new instance of the <see cref="AnneeCollection" /> class.
        /// </summary>
        private AnneeCollection() { }

        /// <summary>
        ///   Retourne une nouvelle instance de <see cref="AnneeCollection" />.
        /// </summary>
        /// <returns>Nouvelle instance de <see cref="AnneeCollection" /></returns>
        public static AnneeCollection NewInstance() => new AnneeCollection();

        /// <summary>
        /// Builds a collection filled from an existing sequence of years.
        /// </summary>
        public static AnneeCollection NewInstance(IEnumerable<Annee> queryResult)
        {
            // Instances are created only through the NewInstance factories, since the constructor
            // is private.
            AnneeCollection collection = new AnneeCollection();
            collection.InitializeCollection(queryResult);
            return collection;
        }
    }
}
