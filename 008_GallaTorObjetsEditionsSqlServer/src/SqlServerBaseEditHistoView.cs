/*
 * Adapts the edit-history view base type to SQL Server with no state of its own. A view can be
 * built from an existing SqlServerBaseEditHisto and a byte rank. It can also be built from a
 * DataRow with its position, or from serialized data, and each of these paths passes straight to
 * the base. Serialization adds nothing to the base payload. The sealed FillParameter overloads
 * send each supported value type to SqlServerWorker.FillParameter, so derived views cannot change
 * how parameters are produced.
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
    public abstract class SqlServerBaseEditHistoView : BaseEditHistoView
    {
        protected SqlServerBaseEditHistoView()
            : base()
        {
        }

        /// <summary>
        /// The parameter type limits the source history to the SQL Server variant; the history
        /// object and its rank are both passed to the base unchanged.
        /// </summary>
        protected SqlServerBaseEditHistoView(SqlServerBaseEditHisto editHisto, byte rang)
            : base(editHisto, rang)
        {
        }

        /// <summary>
        /// Deserialization constructor for the ISerializable path; it restores nothing itself
        /// because the class declares no fields.
        /// </summary>
        protected SqlServerBaseEditHistoView(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// Forwards the row and its index so the base fills the view from that row.
        /// </summary>
        protected SqlServerBaseEditHistoView(DataRow dRow, int rowPosition)
            : base(dRow, rowPosition)
        {
        }

        [SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Only the base values are written, keeping the payload identical to the base type's.
            base.GetObjectData(info, context);
        }

        protected override void InternalSerializeOwnedData(GallaTor.FastSerializer.SerializationWriter writer, object context)
        {
            // Both fast-serializer hooks only delegate, so write and read order is exactly the
            // base order.
            base.InternalSerializeOwnedData(writer, context);
        }

        protected override void InternalDeserializeOwnedData(GallaTor.FastSerializer.SerializationReader reader, object context)
        {
            base.InternalDeserializeOwnedData(reader, context);
        }

        #region Redéfinition de FillParameter

        /// <summary>
        /// Sealed, so every derived view converts strings through SqlServerWorker and returns its
        /// object unchanged.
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
            // No DateTime handling happens in this class; the value goes to SqlServerWorker and
            // its result is returned directly.
            return SqlServerWorker.FillParameter(valeur);
        }

        #endregion
    }
}
