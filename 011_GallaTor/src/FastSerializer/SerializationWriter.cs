using System;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace GallaTor.FastSerializer
{
    /// <summary>
    /// Writes values into an in-memory byte array; <see cref="SerializationReader"/> reads them back in the same order.
    /// The Optimized methods use a variable-length integer encoding and accept null where the type allows it.
    /// </summary>
    public class SerializationWriter : BinaryWriter
    {
        public SerializationWriter() : base(new MemoryStream()) { }

        /// <summary>
        /// Returns the bytes written so far.
        /// </summary>
        public byte[] ToArray()
        {
            Flush();
            return ((MemoryStream)BaseStream).ToArray();
        }

        public void Write(Guid value) => Write(value.ToByteArray());

        public void WriteOptimized(int value) => Write7BitEncodedInt(value);

        public void WriteOptimized(short value) => Write7BitEncodedInt(value);

        public void WriteOptimized(long value)
        {
            ulong v = (ulong)value;
            while (v >= 0x80)
            {
                Write((byte)(v | 0x80));
                v >>= 7;
            }
            Write((byte)v);
        }

        public void WriteOptimized(DateTime value) => WriteOptimized(value.ToBinary());

        public void WriteOptimized(string value)
        {
            Write(value != null);
            if (value != null)
            {
                Write(value);
            }
        }

        public void WriteOptimized(Type value) => WriteOptimized(value?.AssemblyQualifiedName);

        /// <summary>
        /// Writes a nullable value (boxed: null or the value).
        /// </summary>
        public void WriteNullable(object value) => WriteObject(value);

        /// <summary>
        /// Writes any object: null and the common value types get a type code and their value,
        /// other serializable objects (entities, collections...) go through the binary formatter.
        /// </summary>
        public void WriteObject(object value)
        {
            switch (value)
            {
                case null: Write((byte)SerializedType.Null); break;
                case bool b: Write((byte)SerializedType.Boolean); Write(b); break;
                case byte b: Write((byte)SerializedType.Byte); Write(b); break;
                case short s: Write((byte)SerializedType.Int16); WriteOptimized(s); break;
                case int i: Write((byte)SerializedType.Int32); WriteOptimized(i); break;
                case long l: Write((byte)SerializedType.Int64); WriteOptimized(l); break;
                case double d: Write((byte)SerializedType.Double); Write(d); break;
                case decimal m: Write((byte)SerializedType.Decimal); Write(m); break;
                case string s: Write((byte)SerializedType.String); Write(s); break;
                case DateTime dt: Write((byte)SerializedType.DateTime); WriteOptimized(dt); break;
                case Guid g: Write((byte)SerializedType.Guid); Write(g); break;
                default:
                    using (MemoryStream ms = new MemoryStream())
                    {
                        new BinaryFormatter().Serialize(ms, value);
                        Write((byte)SerializedType.Other);
                        WriteOptimized((int)ms.Length);
                        Write(ms.GetBuffer(), 0, (int)ms.Length);
                    }
                    break;
            }
        }
    }

    /// <summary>
    /// Type codes written by <see cref="SerializationWriter.WriteObject"/>.
    /// </summary>
    internal enum SerializedType : byte
    {
        Null, Boolean, Byte, Int16, Int32, Int64, Double, Decimal, String, DateTime, Guid, Other
    }
}
