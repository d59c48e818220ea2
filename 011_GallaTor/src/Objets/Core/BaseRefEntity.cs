/*
 * Base for simple lookup-style values made of a code, a label and a display order, fixed at
 * construction and restored by deserialization. The three fields are appended to the stream after
 * the SerializableObject base data and read back in the same order.
 */
using System;
using System.Runtime.Serialization;
using GallaTor.Extensions;
using GallaTor.FastSerializer;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Classe de base d'une référence d'objet. L'utilisation typique est pour
    /// les tables de lookup, ou il n'est pas nécessaire de faire une
    /// classe distincte pour chaque table de lookup.
    /// </summary>
    [Serializable]
    public abstract class BaseRefEntity : SerializableObject
    {
        #region Globales

        /// <summary>
        /// Set only by the constructors and by InternalDeserializeOwnedData; the public properties
        /// have no setters.
        /// </summary>
        private string _valRef;
        private string _libRef;
        private int _ordre;

        #endregion

        #region Serialization
        
        /// <summary>
        /// Passes straight to SerializableObject, which drives the Internal read methods below.
        /// </summary>
        protected BaseRefEntity(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        [System.Security.SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// Base data goes first, then the code, label and order; InternalDeserializeOwnedData must
        /// keep this order.
        /// </summary>
        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
            if (writer == null)
            {
                throw new ArgumentNullException("writer");
            }

            base.InternalSerializeOwnedData(writer, context);

            writer.WriteOptimized(_valRef);
            writer.WriteOptimized(_libRef);
            writer.WriteOptimized(_ordre);
        }

        /// <summary>
        /// Reads the base data, then the code, label and order in the order they were written.
        /// </summary>
        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
            if (reader == null)
            {
                throw new ArgumentNullException("reader");
            }

            base.InternalDeserializeOwnedData(reader, context);

            _valRef = reader.ReadOptimizedString();
            _libRef = reader.ReadOptimizedString();
            _ordre = reader.ReadOptimizedInt32();
        }

        #endregion

        #region Constructeurs

        /// <summary>
        /// Creates the value with order 0.
        /// </summary>
        protected BaseRefEntity(string valRef, string libRef) : this(valRef, libRef, 0)
        {
        }

        protected BaseRefEntity(string valRef, string libRef, int ordre)
        {
            _valRef = valRef;
            _libRef = libRef;
            _ordre = ordre;
        }

        #endregion

        #region Accesseurs et propriétés

        /// <summary>
        /// Order first, rendered by ToNumberInvariantString, then a hyphen and the label; built
        /// with invariant formatting.
        /// </summary>
        protected string SortString
        {
            get { return "{0}-{1}".ToFormatInvariant(_ordre.ToNumberInvariantString(), _libRef); }
        }

        public string ValRef
        {
            get { return _valRef; }
        }

        public string LibRef
        {
            get { return _libRef; }
        }

        public int Ordre
        {
            get { return _ordre; }
        }

        #endregion
    }
}
