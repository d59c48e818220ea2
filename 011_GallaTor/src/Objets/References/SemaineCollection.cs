using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Security;
using GallaTor.Objets.Core;

namespace GallaTor.Objets.References
{
    /// <summary>
    /// Built only through NewInstance; the constructors are private.
    /// </summary>
    public sealed class SemaineCollection : BaseGenericCollection<Semaine>
    {
        #region ISerializable implementation

        /// <summary>
        /// Deserialize the object
        /// </summary>        
        private SemaineCollection(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// Serialize the object
        /// </summary>
        [SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        #endregion
        #region Constructeur

        private SemaineCollection()
            : base()
        {
        }

        #endregion
        #region Méthodes publiques

        /// <summary>
        /// Retourne une nouvelle instance de SemaineCollection
        /// </summary>
        /// <returns>Une SemaineCollection vide</returns>
        public static SemaineCollection NewInstance()
        {
            return new SemaineCollection();
        }

        /// <summary>
        /// Retourne une nouvelle instance de SemaineCollection en se basant
        /// sur les valeurs d'une autre collection
        /// </summary>
        /// <param name="queryResult">Une autre collection</param>
        /// <returns>Une SemaineCollection remplie ou vide</returns>
        public static SemaineCollection NewInstance(IEnumerable<Semaine> queryResult)
        {
            SemaineCollection joursAvecDonnees = new SemaineCollection();
            // Filled from the given sequence through the base class.
            joursAvecDonnees.InitializeCollection(queryResult);

            return joursAvecDonnees;
        }

        #endregion
    }
}
