/*
 * Puts a StreamWriter behind IStreamWriter. The writer is created only in Initialize, so
 * Initialize must be called before Write, Flush, Dispose or BaseStream.
 */
using System.Diagnostics.CodeAnalysis;
using System.IO;

namespace GallaTor.Wrappers
{
    [ExcludeFromCodeCoverage]
    public sealed class StreamWriterProvider : IStreamWriter
    {
        private StreamWriter _strWriter;

        public Stream BaseStream => _strWriter.BaseStream;

        public void Dispose()
        {
            _strWriter.Dispose();
        }

        public void Flush()
        {
            _strWriter.Flush();
        }

        public void Initialize(string path, bool append, System.Text.Encoding encoding)
        {
            // When append is false, an existing file at path is overwritten.
            _strWriter = new StreamWriter(path, append, encoding);
        }

        public void Write(string value)
        {
            _strWriter.Write(value);
        }
    }
}
