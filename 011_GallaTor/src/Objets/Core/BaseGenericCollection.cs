/*
 * Base for plain generic collections that serialize their items and a Tag into a single byte array
 * stored under the runtime type's full name. GetObjectData and the (info, context) constructor
 * drive the virtual InternalSerializeOwnedData and InternalDeserializeOwnedData. Derived classes
 * extend these and must call the base versions, since flags set only there are checked afterwards
 * and leftover bytes are treated as an error.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Runtime.Serialization;
using GallaTor.Extensions;
using GallaTor.FastSerializer;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Classe abstraite de collection générique qui doit être utilisée
    /// afin d'assurer la sérialisation de toutes les collections.
    /// </summary>
    /// <typeparam name="T">Type de l'entité de la collection</typeparam>
    [Serializable]
    public abstract class BaseGenericCollection<T> : Collection<T>, ISerializable
    {
        #region Globales

        /// <summary>
        /// Set only at the end of the base InternalSerializeOwnedData and checked after writing;
        /// not part of the stream.
        /// </summary>
        [NonSerialized]
        private bool _hasReachedBaseSerialize;

        [NonSerialized]
        private bool _hasReachedBaseDeserialize;

        #endregion

        #region Serialization

        /// <summary>
        /// Chains to the parameterless constructor for an empty list, then refills it from the
        /// stored bytes.
        /// </summary>
        protected BaseGenericCollection(SerializationInfo info, StreamingContext context) : this()
        {
            if (info == null)
            {
                throw new ArgumentNullException("info");
            }

            Deserialize(info, context);
        }

        private void Deserialize(SerializationInfo info, StreamingContext context)
        {
            bool bBitsErreur = false;

            _hasReachedBaseDeserialize = false;

            // The key is the runtime type's full name, so the data must be read back by that same
            // type.
            using (SerializationReader reader = new SerializationReader((byte[])info.GetValue(GetType().FullName, typeof(byte[]))))
            {
                InternalDeserializeOwnedData(reader, context);

                if (reader.BytesRemaining != 0)
                {
                    bBitsErreur = true;
                }
            }

            // The missing-base-call check runs before the leftover-bytes check, so it takes
            // precedence.
            if (!_hasReachedBaseDeserialize)
            {
                throw new SerializationException(CB_Objets_Core.SerializationException_UnreachedDeserialisationProcess_BaseGenericCollection.ToFormatInvariant(GetType().FullName));
            }
            else if (bBitsErreur)
            {
                throw new SerializationException(CB_Objets_Core.SerializationException_BitsError.ToFormatInvariant(GetType().FullName));
            }
        }
        
        /// <summary>
        /// Writes count, items and Tag through the virtual serializer, then stores the bytes under
        /// the type name; a missing base call throws after the bytes have been added.
        /// </summary>
        [System.Security.SecurityCritical]
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            if (info == null)
            {
                throw new ArgumentNullException("info");
            }

            _hasReachedBaseSerialize = false;

            using (SerializationWriter writer = new SerializationWriter())
            {
                InternalSerializeOwnedData(writer, context);
                info.AddValue(GetType().FullName, writer.ToArray());
            }
 
            if (!_hasReachedBaseSerialize)
            {
                throw new SerializationException(CB_Objets_Core.SerializationException_UnreachedSerialisationProcess_BaseGenericCollection.ToFormatInvariant(GetType().FullName));
            }
        }
        
        /// <summary>
        /// Layout: optimized item count, each item through WriteObject, then Tag. Overrides append
        /// their own fields after calling this.
        /// </summary>
        protected virtual void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
            if (writer == null)
            {
                throw new ArgumentNullException("writer");
            }

            writer.WriteOptimized(Items.Count);

            foreach (T obj in Items)
            {
                writer.WriteObject(obj);
            }

            writer.WriteObject(Tag);

            _hasReachedBaseSerialize = true;
        }

        /// <summary>
        /// Reads back in the same order. Items are appended to Items directly, skipping
        /// Collection's InsertItem hook.
        /// </summary>
        protected virtual void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
            if (reader == null)
            {
                throw new ArgumentNullException("reader");
            }

            int count;

            count = reader.ReadOptimizedInt32();

            for (int i = 1; i <= count; i++)
            {
                Items.Add((T)reader.ReadObject());
            }

            Tag = reader.ReadObject();

            _hasReachedBaseDeserialize = true;
        }

        #endregion

        #region Constructeurs

        protected BaseGenericCollection() : base()
        {
        } 

        #endregion

        #region Autres méthodes

        /// <summary>
        /// Adds each element of the query result through Add, so any InsertItem override in a
        /// derived class applies; a null result throws before anything is added.
        /// </summary>
        protected virtual void InitializeCollection(IEnumerable<T> queryResult)
        {
            if (queryResult == null)
            {
                throw new ArgumentNullException("queryResult");
            }

            foreach (T element in queryResult)
            {
                Add(element);
            }
        }
        
        #endregion

        #region ITag

        /// <summary>
        /// Free-form value serialized after the items.
        /// </summary>
        public object Tag { get; set; }

        #endregion

    }
}
