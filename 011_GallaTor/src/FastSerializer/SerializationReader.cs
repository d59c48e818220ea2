/*
 * Reads back, in write order, values from a byte array held in a memory stream, so each read must
 * match the kind and order of the write that produced it. Integers use a variable-length encoding,
 * strings and types carry a presence flag, and ReadObject picks a decoder from a leading type
 * byte.
 */
using System;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace GallaTor.FastSerializer
{
    /// <summary>
    /// Reads back, in the same order, the values written by a <see cref="SerializationWriter"/>.
    /// </summary>
    public class SerializationReader : BinaryReader
    {
        public SerializationReader(byte[] data) : base(new MemoryStream(data)) { }

        /// <summary>
        /// Number of bytes not read yet.
        /// </summary>
        public long BytesRemaining => BaseStream.Length - BaseStream.Position;

        /// <summary>
        /// Takes the next 16 bytes as the Guid's raw bytes; near the end of the data fewer bytes
        /// come back and the Guid constructor throws.
        /// </summary>
        public Guid ReadGuid() => new Guid(ReadBytes(16));

        public int ReadOptimizedInt32() => Read7BitEncodedInt();

        public short ReadOptimizedInt16() => (short)Read7BitEncodedInt();

        /// <summary>
        /// Each byte adds its low 7 bits at a growing shift while its high bit is set; for example
        /// 0xAC, 0x02 gives 0x2C + (2 &lt;&lt; 7) = 300.
        /// </summary>
        public long ReadOptimizedInt64()
        {
            ulong v = 0;
            int shift = 0;
            byte b;
            do
            {
                b = ReadByte();
                v |= (ulong)(b & 0x7F) << shift;
                shift += 7;
            }
            while ((b & 0x80) != 0);
            return (long)v;
        }

        public DateTime ReadOptimizedDateTime() => DateTime.FromBinary(ReadOptimizedInt64());

        /// <summary>
        /// A false flag means null and no string follows.
        /// </summary>
        public string ReadOptimizedString() => ReadBoolean() ? ReadString() : null;

        public Type ReadOptimizedType()
        {
            string name = ReadOptimizedString();
            // With throwOnError set, a name that cannot be resolved throws instead of returning
            // null.
            return name == null ? null : Type.GetType(name, true);
        }

        /// <summary>
        /// Reads a value written by <see cref="SerializationWriter.WriteNullable"/> (null or the boxed value).
        /// </summary>
        public object ReadNullable() => ReadObject();

        public object ReadObject()
        {
            // The leading byte is a SerializedType code.
            switch ((SerializedType)ReadByte())
            {
                case SerializedType.Null: return null;
                case SerializedType.Boolean: return ReadBoolean();
                case SerializedType.Byte: return ReadByte();
                case SerializedType.Int16: return ReadOptimizedInt16();
                case SerializedType.Int32: return ReadOptimizedInt32();
                case SerializedType.Int64: return ReadOptimizedInt64();
                case SerializedType.Double: return ReadDouble();
                case SerializedType.Decimal: return ReadDecimal();
                case SerializedType.String: return ReadString();
                case SerializedType.DateTime: return ReadOptimizedDateTime();
                case SerializedType.Guid: return ReadGuid();
                case SerializedType.Other:
                    // A length prefix gives how many bytes the formatter reads back.
                    using (MemoryStream ms = new MemoryStream(ReadBytes(ReadOptimizedInt32())))
                    {
                        return new BinaryFormatter().Deserialize(ms);
                    }
                default: throw new InvalidDataException();
            }
        }
    }
}
