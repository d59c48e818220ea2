using GallaTor.Objets.Core;
using GallaTor.Objets.Resources;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Security.Permissions;
using System.Xml.Serialization;

using System.Runtime.Serialization;
using System.Security;
using GallaTor.FastSerializer;

namespace GallaTor.Objets.References
{
    ///<summary>Représente une collection de jours.</summary>
    [Serializable()]
    public sealed class JourCollection : BaseGenericCollection<Jour>
    {
        #region SERIALIZATION

        /// <summary>
        /// Deserialization constructor; the base class restores the items.
        /// </summary>
        private JourCollection(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {

        }

        /// <summary>
        /// Adds nothing to the base serialization; the items are written by the base class.
        /// </summary>
        [SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        #endregion

        #region CONSTRUCTEURS
        ///<summary>Empêcher l'instanciation de la collection.</summary>
        private JourCollection() { }
        #endregion

        #region NEW INSTANCE
        ///<summary>Renvoyer une nouvelle instance de la collection.</summary>
        public static JourCollection NewInstance()
        {
            // Instances come only from these factories, because the constructor is private.
            return new JourCollection();
        }

        ///<summary>Renvoyer une nouvelle instance de la collection à partir d'un jeu de données fourni par la data store.</summary>
        ///¬
        ///<param name="queryResult">Le jeu de résultats retourné par la data-store.</param>
        public static JourCollection NewInstance(IEnumerable<Jour> queryResult)
        {
            // The collection is created empty first, then filled from queryResult.
            var outputInstance = new JourCollection();

            // How null or empty input is handled depends on InitializeCollection in the base
            // class.
            outputInstance.InitializeCollection(queryResult);

            // The caller gets a new collection each time, never a shared one.
            return outputInstance;
        }

        #endregion
    }
}
