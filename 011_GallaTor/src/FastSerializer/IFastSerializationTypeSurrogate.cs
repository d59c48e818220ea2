using System;

namespace GallaTor.FastSerializer
{
    /// <summary>
    /// Implemented by an custom serializer capable of serializing a certain type.
    /// </summary>
    public interface IFastSerializationTypeSurrogate
    {
        /// <summary>
        /// Determines which types this serializer supports.
        /// </summary>
        /// <param name="type">Type in question</param>
        /// <returns>Whether the implementing class supports serialization of the specified type.</returns>
        bool SupportsType(Type type);

        /// <summary>
        /// Serialize an object of the supported type.
        /// </summary>
        /// <param name="writer">See <see cref="SerializationWriter"/>. Also, see <see cref="Serializer.Serialize(object, SerializationWriter)"/> for a convenient method to nest serialization.</param>
        /// <param name="value">Object to be serialized.</param>
        void Serialize(SerializationWriter writer, object value);

        /// <summary>
        /// Deserialize a supporting object.
        /// </summary>
        /// <param name="reader">See <see cref="SerializationReader"/>. Also, see <see cref="Serializer.Deserialize"/> for a convenient method to nest deserialization.</param>
        /// <param name="type">Type of the deserialized object.</param>
        /// <returns>Deserialized object.</returns>
        object Deserialize(SerializationReader reader, Type type);
    }
}
