using System;
using System.Data;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;
using System.Security;
using GallaTor.Exceptions;
using GallaTor.Extensions;
using GallaTor.FastSerializer;
using GallaTor.Objets.Core.Exceptions;
using GallaTor.Data;

namespace GallaTor.Objets.Core
{
    [Serializable]
    public abstract partial class BaseDataEntityCollection<T> : BaseEntityCollection<T>, IDataEntityCollection, IDataLoading, IDataProcesssingEvents, IDataQueryExecEvents
        where T : DataEntity

        // --- Tous les composants fils qui dérive de cette classe doivent posséder :
        // --- - [Serializable]  (car il n'y a plus de constructeur par défaut dans son hiérarchie
        // --- - Le constructeur protected de désérialisation invoquant le base constructeur
        // --- - le GetObjectData invoquant base.GetObjectData
    {
        /// <summary>
        /// True between the begin-query event and its end or error event. It is also serialized, so
        /// a copy taken mid-query reports that it is still executing.
        /// </summary>
        private bool _isExecutingQuery;
        private Guid _spyGuid;

        #region constructeur par desérialisation

        protected BaseDataEntityCollection(SerializationInfo info, StreamingContext context)
            : base(info, context)
        // --- IL FAUT TOUJOURS SUPPRIMER LE [Serializable] sur la classe dérivée
        // --- et le constructeur de désérialisation
        // --- Il est hérité par la classe dérivée
        {
        }

        // --- IL FAUT TOUJOURS SUPPRIMER le [Serializable]  sur la classe dérivée
        // --- et le constructeur de désérialisation
        // --- Il est hérité par la classe dérivée
        [SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        #endregion constructeur par desérialisation

        #region Sérialisation - Désérialisation

        /// <summary>
        /// The base data is written first and this class's flag last. The reader below must consume
        /// it in that same position.
        /// </summary>
        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
            if (writer == null)
            {
                throw new ArgumentNullException("writer");
            }

            // --- Toujours appeler la classe de base WriteOwnerData
            base.InternalSerializeOwnedData(writer, context);

            // -- Enfin écrire les membres de cette classe en dernier
            writer.Write(this._isExecutingQuery);
        }

        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
            if (reader == null)
            {
                throw new ArgumentNullException("reader");
            }

            // -- Les variables membres doivent être lues dans le même ordre
            // que dans la fonction InternalSerializeOwnedData

            // -- Appeler la méthode de la classe de base
            base.InternalDeserializeOwnedData(reader, context);

            // -- lire les variables membres de cette classe
            this._isExecutingQuery = reader.ReadBoolean();
        }

        #endregion Sérialisation - Désérialisation

        #region Constructeurs

        /// <summary>
        /// Constructeur par défaut
        /// </summary>
        protected BaseDataEntityCollection()
        {
            Initialize();
        }

        #endregion Constructeur

        #region Private

        /// <summary>
        /// Initialiser les variables de la classe
        /// </summary>
        private void Initialize()
        {
            _isExecutingQuery = false;
        }

        #endregion Private

        #region Protected

        /// <summary>
        /// Replaces the whole contents with the table rows: the true argument clears the collection
        /// before filling it.
        /// </summary>
        protected virtual void InitializeCollection(DataTable dTable)
        {
            if (dTable == null)
            {
                throw new ArgumentNullException("dTable");
            }

            this.Fill(true, dTable);
        }

        #endregion Protected
    }
}
