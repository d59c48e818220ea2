/*
 * Applies the same SQL Server adaptation to the edit-history follow-up base type, and adds no
 * fields. Construction from nothing, from a DataRow with its position, or from SerializationInfo
 * is forwarded to the base. Both serialization paths are forwarded the same way. Each
 * FillParameter overload is sealed and returns the result of the matching
 * SqlServerWorker.FillParameter call, which fixes the conversion of string, bool, byte, int, long,
 * float, double, decimal and DateTime values for every subclass.
 */
using System;
using System.Data;
using System.Runtime.Serialization;
using System.Security;
using System.Data.SqlTypes;
using GallaTor.Data.SqlServer;

namespace GallaTor.Objets.Editions.SqlServer
{
    [Serializable]
    public abstract class SqlServerBaseEditHistoSuivi : BaseEditHistoSuivi
    {
        protected SqlServerBaseEditHistoSuivi()
            : base()
        {
        }

        /// <summary>
        /// Needed by the standard ISerializable deserialization path; all stored values are
        /// restored by the base constructor.
        /// </summary>
        protected SqlServerBaseEditHistoSuivi(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// The row and row position reach the base untouched, so the base alone decides which
        /// columns are read.
        /// </summary>
        protected SqlServerBaseEditHistoSuivi(DataRow dRow, int rowPosition)
            : base(dRow, rowPosition)
        {
        }

        [SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Nothing is added to the SerializationInfo beyond the base values, because this class
            // has no state of its own.
            base.GetObjectData(info, context);
        }

        protected override void InternalSerializeOwnedData(GallaTor.FastSerializer.SerializationWriter writer, object context)
        {
            // Writer and reader must stay symmetric; both only delegate, so the stream matches
            // what the base expects.
            base.InternalSerializeOwnedData(writer, context);
        }
        protected override void InternalDeserializeOwnedData(GallaTor.FastSerializer.SerializationReader reader, object context)
        {
            base.InternalDeserializeOwnedData(reader, context);
        }

        #region Redéfinition de FillParameter

        /// <summary>
        /// Sealing fixes the string conversion for every derived class; the object built by
        /// SqlServerWorker is returned directly.
        /// </summary>
        protected sealed override object FillParameter(string valeur)
        {
            return SqlServerWorker.FillParameter(valeur);
        }

        protected sealed override object FillParameter(bool valeur)
        {
            return SqlServerWorker.FillParameter(valeur);
        }

        protected sealed override object FillParameter(byte valeur)
        {
            return SqlServerWorker.FillParameter(valeur);
        }

        protected sealed override object FillParameter(int valeur)
        {
            return SqlServerWorker.FillParameter(valeur);
        }

        protected sealed override object FillParameter(long valeur)
        {
            return SqlServerWorker.FillParameter(valeur);
        }

        protected sealed override object FillParameter(float valeur)
        {
            return SqlServerWorker.FillParameter(valeur);
        }

        protected sealed override object FillParameter(double valeur)
        {
            return SqlServerWorker.FillParameter(valeur);
        }

        protected sealed override object FillParameter(decimal valeur)
        {
            return SqlServerWorker.FillParameter(valeur);
        }

        protected sealed override object FillParameter(DateTime valeur)
        {
            // The DateTime value is passed through without any check here; its SQL Server
            // conversion is decided by SqlServerWorker.
            return SqlServerWorker.FillParameter(valeur);
        }

        #endregion
    }
}
