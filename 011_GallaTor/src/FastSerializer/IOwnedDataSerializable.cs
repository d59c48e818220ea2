using System;

namespace GallaTor.FastSerializer
{
    /// <summary>
    /// When implemented by a Type, will serialize its own state, not using any of the traditional type serializers.
    /// </summary>
    public interface IOwnedDataSerializable
    {
        /// <summary>
        /// Serializes the owned data.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="context">The context.</param>
        void SerializeOwnedData(SerializationWriter writer, object context);

        /// <summary>
        /// Deserializes the owned data.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="context">The context.</param>
        void DeserializeOwnedData(SerializationReader reader, object context);
    }
}
