using System;
using System.Reflection;
using System.Runtime.Serialization;
using GallaTor.Extensions;
using GallaTor.FastSerializer;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Classe de base des objets sérialisables en binaire : les données propres de chaque classe
    /// dérivée passent par InternalSerializeOwnedData / InternalDeserializeOwnedData, dans le même ordre.
    /// </summary>
    [Serializable]
    public abstract class SerializableObject : ISerializable
    {
        protected SerializableObject()
        {
        }

        /// <summary>
        /// Constructeur de désérialisation : relit les données propres écrites par GetObjectData.
        /// </summary>
        protected SerializableObject(SerializationInfo info, StreamingContext context)
        {
            if (info == null)
            {
                throw new ArgumentNullException("info");
            }

            using (SerializationReader reader = new SerializationReader((byte[])info.GetValue(GetType().FullName, typeof(byte[]))))
            {
                InternalDeserializeOwnedData(reader, context);

                if (reader.BytesRemaining != 0)
                {
                    throw new SerializationException(CB_Objets_Core.SerializationException_BitsError.ToFormatInvariant(GetType().FullName));
                }
            }
        }

        [System.Security.SecurityCritical]
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            if (info == null)
            {
                throw new ArgumentNullException("info");
            }

            using (SerializationWriter writer = new SerializationWriter())
            {
                InternalSerializeOwnedData(writer, context);
                info.AddValue(GetType().FullName, writer.ToArray());
            }
        }

        /// <summary>
        /// Ecrit les données propres de l'objet ; les classes dérivées appellent la base en premier.
        /// </summary>
        protected virtual void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
        }

        /// <summary>
        /// Relit les données propres de l'objet dans l'ordre de InternalSerializeOwnedData.
        /// </summary>
        protected virtual void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
        }

        /// <summary>
        /// Crée une copie exacte de cet objet.
        /// </summary>
        public SerializableObject GetCopy()
        {
            return CopyCore();
        }

        /// <summary>
        /// Copie par un aller-retour de sérialisation (contexte Clone) à travers le constructeur de désérialisation.
        /// </summary>
        protected virtual SerializableObject CopyCore()
        {
            SerializationInfo info = new SerializationInfo(GetType(), new FormatterConverter());
            StreamingContext context = new StreamingContext(StreamingContextStates.Clone);
            GetObjectData(info, context);
            return (SerializableObject)Activator.CreateInstance(GetType(), BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { info, context }, null);
        }
    }
}
