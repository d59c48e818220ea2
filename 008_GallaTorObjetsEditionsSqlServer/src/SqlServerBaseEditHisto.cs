/*
 * Adapts the edit-history base type to SQL Server without adding any state. Every constructor and
 * each serialization override passes its arguments straight to the base, so data read from a
 * DataRow or a serialized stream is handled entirely there. The FillParameter overloads are
 * sealed, and each sends its value to SqlServerWorker.FillParameter. Concrete subclasses therefore
 * get one fixed SQL Server conversion per CLR type and cannot replace it.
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
    public abstract class SqlServerBaseEditHisto : BaseEditHisto
    {
        protected SqlServerBaseEditHisto()
            : base()
        {
        }

        /// <summary>
        /// Deserialization constructor for the standard ISerializable path; a [Serializable] type
        /// needs it to be rebuilt from SerializationInfo.
        /// </summary>
        protected SqlServerBaseEditHisto(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// Hands the row and its position to the base unchanged; no column is read at this level.
        /// </summary>
        protected SqlServerBaseEditHisto(DataRow dRow, int rowPosition)
            : base(dRow, rowPosition)
        {
        }

        [SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Writes only what the base writes, since this class declares no fields.
            base.GetObjectData(info, context);
        }

        protected override void InternalSerializeOwnedData(GallaTor.FastSerializer.SerializationWriter writer, object context)
        {
            // The write and read hooks both forward to the base, so the fast-serializer stream
            // layout is the base layout.
            base.InternalSerializeOwnedData(writer, context);
        }
        protected override void InternalDeserializeOwnedData(GallaTor.FastSerializer.SerializationReader reader, object context)
        {
            base.InternalDeserializeOwnedData(reader, context);
        }

        #region Redéfinition de FillParameter

        /// <summary>
        /// Sealed: every subclass converts strings this way, and the object SqlServerWorker returns
        /// is given back to the caller as-is.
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
            // DateTime values go to SqlServerWorker unchanged; this class does no range check or
            // conversion.
            return SqlServerWorker.FillParameter(valeur);
        }

        #endregion
    }
}
