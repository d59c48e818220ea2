namespace GallaTor.FastSerializer
{
    /// <summary>
    /// Allows a strategy for how to compress bytes
    /// </summary>
    public interface IByteCompressor
    {
        /// <summary>
        /// Compresses an array of bytes.
        /// </summary>
        /// <param name="serializedData">The serialized data.</param>
        byte[] Compress(byte[] serializedData);

        /// <summary>
        /// Decompresses an array of bytes.
        /// </summary>
        /// <param name="compressedData">The compressed data.</param>
        byte[] Decompress(byte[] compressedData);
    }
}
