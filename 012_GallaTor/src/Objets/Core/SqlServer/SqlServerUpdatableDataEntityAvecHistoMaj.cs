namespace GallaTor.Objets.Core.SqlServer
{
    using System.Runtime.Serialization;

    using GallaTor.Data.SqlServer;
    using GallaTor.FastSerializer;

    /// <summary>
    /// Updatable persistant SQLServer data entity class with modification history
    /// </summary>
    [System.Serializable]
    public abstract class SqlServerUpdatableDataEntityAvecHistoMaj : UpdatableDataEntityAvecHistoMaj
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="SqlServerUpdatableDataEntityAvecHistoMaj"/> class.
        /// </summary>
        /// <param name="info">Object containing the existing serialization information,</param>
        /// <param name="context">Streaming context.</param>
        protected SqlServerUpdatableDataEntityAvecHistoMaj(SerializationInfo info, StreamingContext context) : base(info, context) { }

        /// <summary>
        /// Sets the <see cref="T:System.Runtime.Serialization.SerializationInfo"></see> with information about the object.
        /// </summary>
        /// <param name="info">The <see cref="T:System.Runtime.Serialization.SerializationInfo"></see> that holds the serialized object data.</param>
        /// <param name="context">The <see cref="T:System.Runtime.Serialization.StreamingContext"></see> that contains contextual information about the source or destination.</param>
        [System.Security.SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Adds no fields of its own, so the serialized form is exactly the base entity's;
            // extra state added here must also be written in this method.
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// Called when [serialize owned data].
        /// </summary>     
        /// <param name="writer">SerializationWriter class.</param>
        /// <param name="context">Serialization context property.</param>
        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
            // Only the base's owned data is written; any field added to this class must be written
            // here and read back in the same order in InternalDeserializeOwnedData.
            base.InternalSerializeOwnedData(writer, context);
        }

        /// <summary>
        /// Called when [deserialize owned data].
        /// </summary>
        /// <param name="reader">SerializationReader class.</param>
        /// <param name="context">Read Serialization context.</param>
        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
            // Must read exactly what InternalSerializeOwnedData wrote, in the same order, or every
            // later value in the stream is misread.
            base.InternalDeserializeOwnedData(reader, context);
        }

        /// <summary>
        /// Constructor used for generating fake data or for characterization in a picklist. This constructor also serves as the parameterless constructor for this class.
        /// </summary>
        protected SqlServerUpdatableDataEntityAvecHistoMaj()
        {
        }

        /// <summary>
        /// Constructor which fills its members from a data Row.
        /// </summary>
        /// <param name="dRow">Encapsulated data row.</param>
        /// <param name="rowPosition">Data row index.</param>
        protected SqlServerUpdatableDataEntityAvecHistoMaj(System.Data.DataRow dRow, int rowPosition) : base(dRow, rowPosition) { }

        /// <summary>
        /// Prépare le paramètre pour le serveur de base de données à partir du type de la valeur.
        /// </summary>
        /// <param name="valeur">The valeur.</param>
        /// <returns>Returns the database parameter.</returns>
        protected override sealed object FillParameter(string valeur)
        {
            // Sealed so every derived entity builds SQL Server parameters through SqlServerWorker;
            // derived classes cannot switch a single value type to another provider.
            return SqlServerWorker.FillParameter(valeur);
        }

        /// <summary>
        /// Prépare le paramètre pour le serveur de base de données à partir du type de la valeur.
        /// </summary>
        /// <param name="valeur">The valeur.</param>
        /// <returns>Returns the database parameter.</returns>
        protected override sealed object FillParameter(bool valeur)
        {
            // Same routing as the string overload: the value's type picks the SqlServerWorker
            // overload, and the entity adds no conversion of its own.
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
            // DateTime values are passed through unchanged; any range or precision limit of the
            // SQL Server column type is left to SqlServerWorker.
            return SqlServerWorker.FillParameter(valeur);
        }
    }
}
