namespace GallaTor.Objets.Core.SqlServer
{
    using System.Runtime.Serialization;

    using GallaTor.Data.SqlServer;
    using GallaTor.FastSerializer;

    /// <summary>
    /// Updatable persistant SQLServer data entity class
    /// </summary>
    [System.Serializable]
    public abstract class SqlServerUpdatableDataEntity : UpdatableDataEntity
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="SqlServerUpdatableDataEntity"/> class.
        /// </summary>
        /// <param name="info">Object containing the existing serialization information,</param>
        /// <param name="context">Streaming context.</param>
        protected SqlServerUpdatableDataEntity(SerializationInfo info, StreamingContext context) : base(info, context) { }

        /// <summary>
        /// Sets the <see cref="T:System.Runtime.Serialization.SerializationInfo"></see> with information about the object.
        /// </summary>
        /// <param name="info">The <see cref="T:System.Runtime.Serialization.SerializationInfo"></see> that holds the serialized object data.</param>
        /// <param name="context">The <see cref="T:System.Runtime.Serialization.StreamingContext"></see> that contains contextual information about the source or destination.</param>
        [System.Security.SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // No state of its own is added, so serialization is exactly the base entity's; new
            // fields here must be added to this method as well.
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// Called when [serialize owned data].
        /// </summary>     
        /// <param name="writer">SerializationWriter class.</param>
        /// <param name="context">Serialization context property.</param>
        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
            // Write order here must match the read order in InternalDeserializeOwnedData,
            // otherwise the values read back are shifted.
            base.InternalSerializeOwnedData(writer, context);
        }

        /// <summary>
        /// Called when [deserialize owned data].
        /// </summary>
        /// <param name="reader">SerializationReader class.</param>
        /// <param name="context">Read Serialization context.</param>
        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
            // Mirrors InternalSerializeOwnedData; both must change together.
            base.InternalDeserializeOwnedData(reader, context);
        }

        /// <summary>
        /// Constructor used for generating fake data or for characterization in a picklist. This constructor also serves as the parameterless constructor for this class.
        /// </summary>
        protected SqlServerUpdatableDataEntity()
        {
        }

        /// <summary>
        /// Constructor which fills its members from a data Row.
        /// </summary>
        /// <param name="dRow">Encapsulated data row.</param>
        /// <param name="rowPosition">Data row index.</param>
        protected SqlServerUpdatableDataEntity(System.Data.DataRow dRow, int rowPosition) : base(dRow, rowPosition) { }

        /// <summary>
        /// Constructor which fills its members from a data Row.
        /// </summary>
        /// <param name="dRow">Encapsulated data row.</param>
        /// <param name="rowPosition">Data row index.</param>
        /// <param name="bNoDatastateChangeToPersistant">Setting this flag to true, will not call SetDatastateToPersistant() from constructor </param>
        protected SqlServerUpdatableDataEntity(System.Data.DataRow dRow, int rowPosition, bool bNoDatastateChangeToPersistant) : base(dRow, rowPosition, bNoDatastateChangeToPersistant) { }

        /// <summary>
        /// Prépare le paramètre pour le serveur de base de données à partir du type de la valeur.
        /// </summary>
        /// <param name="valeur">The valeur.</param>
        /// <returns>Returns the database parameter.</returns>
        protected override sealed object FillParameter(string valeur)
        {
            // Sealed so that all derived entities produce SQL Server parameters through
            // SqlServerWorker, one overload per value type.
            return SqlServerWorker.FillParameter(valeur);
        }

        /// <summary>
        /// Prépare le paramètre pour le serveur de base de données à partir du type de la valeur.
        /// </summary>
        /// <param name="valeur">The valeur.</param>
        /// <returns>Returns the database parameter.</returns>
        protected override sealed object FillParameter(bool valeur)
        {
            return SqlServerWorker.FillParameter(valeur);
        }

        /// <summary>
        /// Prépare le paramètre pour le serveur de base de données à partir du type de la valeur.
        /// </summary>
        /// <param name="valeur">The valeur.</param>
        /// <returns>Returns the database parameter.</returns>
        protected override sealed object FillParameter(byte valeur)
        {
            return SqlServerWorker.FillParameter(valeur);
        }

        /// <summary>
        /// Prépare le paramètre pour le serveur de base de données à partir du type de la valeur.
        /// </summary>
        /// <param name="valeur">The valeur.</param>
        /// <returns>Returns the database parameter.</returns>
        protected override sealed object FillParameter(int valeur)
        {
            return SqlServerWorker.FillParameter(valeur);
        }

        /// <summary>
        /// Prépare le paramètre pour le serveur de base de données à partir du type de la valeur.
        /// </summary>
        /// <param name="valeur">The valeur.</param>
        /// <returns>Returns the database parameter.</returns>
        protected override sealed object FillParameter(long valeur)
        {
            return SqlServerWorker.FillParameter(valeur);
        }

        /// <summary>
        /// Prépare le paramètre pour le serveur de base de données à partir du type de la valeur.
        /// </summary>
        /// <param name="valeur">The valeur.</param>
        /// <returns>Returns the database parameter.</returns>
        protected override sealed object FillParameter(float valeur)
        {
            return SqlServerWorker.FillParameter(valeur);
        }

        /// <summary>
        /// Prépare le paramètre pour le serveur de base de données à partir du type de la valeur.
        /// </summary>
        /// <param name="valeur">The valeur.</param>
        /// <returns>Returns the database parameter.</returns>
        protected override sealed object FillParameter(double valeur)
        {
            return SqlServerWorker.FillParameter(valeur);
        }

        /// <summary>
        /// Prépare le paramètre pour le serveur de base de données à partir du type de la valeur.
        /// </summary>
        /// <param name="valeur">The valeur.</param>
        /// <returns>Returns the database parameter.</returns>
        protected override sealed object FillParameter(decimal valeur)
        {
            return SqlServerWorker.FillParameter(valeur);
        }

        /// <summary>
        /// Prépare le paramètre pour le serveur de base de données à partir du type de la valeur.
        /// </summary>
        /// <param name="valeur">The valeur.</param>
        /// <returns>Returns the database parameter.</returns>
        protected override sealed object FillParameter(System.DateTime valeur)
        {
            // DateTime is passed as is; this class does no rounding, time-zone or range conversion
            // before SqlServerWorker.
            return SqlServerWorker.FillParameter(valeur);
        }
    }
}
