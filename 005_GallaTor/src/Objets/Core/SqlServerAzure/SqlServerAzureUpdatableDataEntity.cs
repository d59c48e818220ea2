/*
 * Abstract base for updatable data entities that use the SQL Server Azure data layer. Each
 * constructor passes its arguments unchanged to UpdatableDataEntity. The serialization overrides
 * call only the base, so this class adds no stored state. Each FillParameter overload is sealed
 * and hands its typed value to SqlServerAzureWorker.FillParameter. As a result, every subclass
 * builds parameter values the same way.
 */
namespace GallaTor.Objets.Core.SqlServerAzure
{
    using GallaTor.Data.SqlServerAzure;
    using System;
    using System.Data;
    using System.Runtime.Serialization;
    using System.Security;

    /// <summary>
    /// The serialization constructor and the GetObjectData override rely on this attribute for
    /// runtime serialization.
    /// </summary>
    [SerializableAttribute()]
    public abstract class SqlServerAzureUpdatableDataEntity : UpdatableDataEntity
    {
        protected SqlServerAzureUpdatableDataEntity() : base() { }
        protected SqlServerAzureUpdatableDataEntity(SerializationInfo info, StreamingContext context) : base(info, context) { }
        protected SqlServerAzureUpdatableDataEntity(DataRow dRow, Int32 rowPosition) : base(dRow, rowPosition) { }
        /// <summary>
        /// The Boolean flag goes to the base constructor unchanged. This class never reads it.
        /// </summary>
        protected SqlServerAzureUpdatableDataEntity(DataRow dRow, Int32 rowPosition, Boolean bNoDatastateChangeToPersistant) : base(dRow, rowPosition, bNoDatastateChangeToPersistant) { }


        /// <summary>
        /// This override adds no fields, so the serialized content is exactly what the base writes.
        /// </summary>
        [SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// If owned data is ever added here, InternalDeserializeOwnedData must read it back in the
        /// same order, or the fast-serializer stream will fall out of step.
        /// </summary>
        protected override void InternalSerializeOwnedData(GallaTor.FastSerializer.SerializationWriter writer, Object context)
        {
            base.InternalSerializeOwnedData(writer, context);
        }

        protected override void InternalDeserializeOwnedData(GallaTor.FastSerializer.SerializationReader reader, Object context)
        {
            base.InternalDeserializeOwnedData(reader, context);
        }

        /// <summary>
        /// Sealed, so a derived entity cannot change how a string becomes a parameter object. The
        /// same applies to every overload below.
        /// </summary>
        protected sealed override Object FillParameter(String valeur)
        {
            return SqlServerAzureWorker.FillParameter(valeur);
        }


        protected sealed override Object FillParameter(Boolean valeur)
        {
            return SqlServerAzureWorker.FillParameter(valeur);
        }


        protected sealed override Object FillParameter(Byte valeur)
        {
            return SqlServerAzureWorker.FillParameter(valeur);
        }


        protected sealed override Object FillParameter(Int32 valeur)
        {
            return SqlServerAzureWorker.FillParameter(valeur);
        }


        protected sealed override Object FillParameter(Int64 valeur)
        {
            return SqlServerAzureWorker.FillParameter(valeur);
        }


        protected sealed override Object FillParameter(Single valeur)
        {
            return SqlServerAzureWorker.FillParameter(valeur);
        }


        protected sealed override Object FillParameter(Double valeur)
        {
            return SqlServerAzureWorker.FillParameter(valeur);
        }


        protected sealed override Object FillParameter(Decimal valeur)
        {
            return SqlServerAzureWorker.FillParameter(valeur);
        }


        protected sealed override Object FillParameter(DateTime valeur)
        {
            return SqlServerAzureWorker.FillParameter(valeur);
        }

    }
}
