/*
 * Abstract base for updatable entities with update history that use the SQL Server Azure data
 * layer. It mirrors the plain updatable base class but derives from
 * UpdatableDataEntityAvecHistoMaj. Its three constructors pass their arguments straight to that
 * base. The serialization overrides call only the base. Each sealed FillParameter overload hands
 * its typed value to SqlServerAzureWorker.FillParameter, so subclasses cannot swap in another
 * conversion.
 */
namespace GallaTor.Objets.Core.SqlServerAzure
{
    using GallaTor.Data.SqlServerAzure;
    using System;
    using System.Data;
    using System.Runtime.Serialization;
    using System.Security;

    /// <summary>
    /// The serialization constructor at 103 and the GetObjectData override depend on this
    /// attribute.
    /// </summary>
    [SerializableAttribute()]
    public abstract class SqlServerAzureUpdatableDataEntityAvecHistoMaj : UpdatableDataEntityAvecHistoMaj
    {
        protected SqlServerAzureUpdatableDataEntityAvecHistoMaj() : base() { }
        protected SqlServerAzureUpdatableDataEntityAvecHistoMaj(SerializationInfo info, StreamingContext context) : base(info, context) { }
        /// <summary>
        /// Unlike the plain updatable base class, there is no overload taking a data-state flag.
        /// </summary>
        protected SqlServerAzureUpdatableDataEntityAvecHistoMaj(DataRow dRow, Int32 rowPosition) : base(dRow, rowPosition) { }


        /// <summary>
        /// This override writes nothing beyond what the base writes.
        /// </summary>
        [SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// Any owned data added here must be read back in the same order by
        /// InternalDeserializeOwnedData.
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
        /// Sealed, so conversion of string values to parameter objects stays with
        /// SqlServerAzureWorker for every derived entity.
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
