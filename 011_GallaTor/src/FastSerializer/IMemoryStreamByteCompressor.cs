using System.IO;

namespace GallaTor.FastSerializer
{
    /// <summary>
    /// Describes a byte compression strategy which, for performance, also supports memory streams
    /// </summary>
    public interface IMemoryStreamByteCompressor : IByteCompressor
    {
        /// <summary>
        /// Compresses a memory stream of bytes stored in its internal buffer and then returns a byte array.
        /// </summary>
        /// <param name="memoryStream">The memory stream.</param>
        byte[] Compress(MemoryStream memoryStream);
    }
}
