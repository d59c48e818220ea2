namespace GallaTor.Objets.Editions
{
    using GallaTor.FastSerializer;
    using GallaTor.Objets.Core;
    using System;
    using System.Collections.Generic;
    using System.Runtime.Serialization;
    #region BaseModèleÉdition
    /// <summary>
    /// Classe de base des modèle d'édition, est sérialisable pour pourvoir être utilisé sur le client WPF.
    /// </summary>
    [Serializable]
    public class BaseModeleEdition : SerializableObject, ICapaciteEdition, ICapaciteGroupeDocument
    {
        private int _idEdition;
        private string _titre;
        private bool _hasReedition;
        private bool _canEditMasse;
        private bool _canEditPonctuelle;
        private bool _canEditRelance;
        private bool _showInList;
        private Type _classType;

        /// <summary>
        /// Initialise une instance de <see cref="BaseModeleEdition"/>
        /// </summary>
        /// <param name="capaciteModele">Les capacités du modèle d'édition.</param>
        public BaseModeleEdition(ICapaciteEdition capaciteModele)
        {
            if (capaciteModele == null)
            {
                throw new ArgumentNullException(nameof(capaciteModele));
            }

            _idEdition = capaciteModele.CodeModele;
            _titre = capaciteModele.Titre;
            _hasReedition = capaciteModele.HasReedition;
            _canEditMasse = capaciteModele.CanEditMasse;
            _canEditPonctuelle = capaciteModele.CanEditPonctuelle;
            _canEditRelance = capaciteModele.CanEditRelance;
            // Stored in an auto-property rather than a field, so it is not part of the custom
            // serialization below and is false on a deserialized instance.
            CanSuiviReponse = capaciteModele.CanSuiviReponse;
            _showInList = capaciteModele.ShowInList;
            // ShowInList and ClassType are also read from ICapaciteEdition, even though this class
            // lists them as group document members.
            _classType = capaciteModele.ClassType;
        }

        /// <summary>
        /// Initialise une instance de <see cref="BaseModeleEdition"/>
        /// This is the deserialization constructor.
        /// </summary>
        protected BaseModeleEdition(SerializationInfo info, StreamingContext context)
            : base(info, context)
        { }

        #region ISerializable members

        /// <summary>
        /// Populates a <see cref="System.Runtime.Serialization.SerializationInfo"/>
        /// with the data needed to serialize the target object.
        /// </summary>
        /// <param name="info">The <see cref="System.Runtime.Serialization.SerializationInfo"/>
        /// to populate with data.</param>
        /// <param name="context">The destination (see <see cref="System.Runtime.Serialization.StreamingContext"/>) for this serialization.</param>
        [System.Security.SecurityCritical()]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Only the base class data is written here; the fields of this class go through
            // InternalSerializeOwnedData.
            base.GetObjectData(info, context);
        }

        #endregion
        #region System.Serialization.ISerializable mechanism
        /// <summary>
        /// Serialize the fixed length fields
        /// </summary>
        /// <param name="writer">The writer receiving the data.</param>
        /// <param name="context">The serialization context.</param>
        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
            if (writer == null)
            {
                throw new ArgumentNullException(nameof(writer));
            }

            base.InternalSerializeOwnedData(writer, context);

            // Encode le max dans des octets
            writer.WriteOptimized(_idEdition);
            writer.WriteOptimized(_titre);
            writer.Write(_hasReedition);
            writer.Write(_canEditMasse);
            writer.Write(_canEditPonctuelle);
            writer.Write(_canEditRelance);
            writer.Write(_showInList);
            writer.WriteOptimized(_classType);
        }

        /// <summary>
        /// Deserialize the fixed length fields
        /// </summary>
        /// <param name="reader">The reader providing the data.</param>
        /// <param name="context">The serialization context.</param>
        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
            if (reader == null)
            {
                throw new ArgumentNullException(nameof(reader));
            }

            base.InternalDeserializeOwnedData(reader, context);

            // Décode le max dans des octets
            _idEdition = reader.ReadOptimizedInt32();
            _titre = reader.ReadOptimizedString();
            _hasReedition = reader.ReadBoolean();
            _canEditMasse = reader.ReadBoolean();
            _canEditPonctuelle = reader.ReadBoolean();
            _canEditRelance = reader.ReadBoolean();
            _showInList = reader.ReadBoolean();
            _classType = reader.ReadOptimizedType();
        }
        #endregion
        #region ICapaciteEdition members

        public int CodeModele
        {
            get { return _idEdition; }
        }

        public string Titre
        {
            get { return _titre; }
        }

        public bool HasReedition
        {
            get { return _hasReedition; }
        }

        public bool CanEditMasse
        {
            get { return _canEditMasse; }
        }

        public bool CanEditPonctuelle
        {
            get { return _canEditPonctuelle; }
        }

        public bool CanEditRelance
        {
            get { return _canEditRelance; }
        }

        public bool CanSuiviReponse { get; private set; }

        #endregion ICapaciteEdition members
        #region ICapaciteGroupeDocument members

        public bool ShowInList
        {
            get { return _showInList; }
        }

        public Type ClassType
        {
            get { return _classType; }
        }
        #endregion
    }
    #endregion BaseModèleÉdition
    #region BaseModeleEditionCollection<TModele>
    /// <summary>
    /// Classe de base des collection de modèle d'édition, est sérialisable pour pourvoir être utilisé sur le client WPF.
    /// </summary>
    /// <typeparam name="TModele">Le type de modèle d'édition.</typeparam>
    [Serializable]
    public abstract class BaseModeleEditionCollection<TModele> : System.Collections.ObjectModel.Collection<TModele>
        where TModele : BaseModeleEdition
    {
        protected BaseModeleEditionCollection()
        { }

        protected BaseModeleEditionCollection(System.Collections.Generic.IEnumerable<TModele> queryResult)
        {
            if (queryResult == null)
            {
                throw new ArgumentNullException(nameof(queryResult));
            }

            // Keeps the order of the source sequence; null items are added as they are.
            foreach (TModele m in queryResult)
            {
                base.Add(m);
            }
        }
    }
    #endregion BaseModeleEditionCollection<TModele>
    #region BaseModeleEditionDictionary<TModele>
    /// <summary>
    /// Dictionnary des modèles d'édition, est sérialisable pour pourvoir être utilisé sur le client WPF.
    /// </summary>
    /// <typeparam name="TModele">Le type de modèle d'édition.</typeparam>
    [Serializable]
    public abstract class BaseModeleEditionDictionary<TModele> : System.Collections.Generic.Dictionary<int, TModele>
        where TModele : BaseModeleEdition
    {
        protected BaseModeleEditionDictionary()
        { }

        protected BaseModeleEditionDictionary(IEnumerable<TModele> queryResult)
        {
            if (queryResult == null)
            {
                throw new ArgumentNullException(nameof(queryResult));
            }

            foreach (TModele m in queryResult)
            {
                // Keyed by CodeModele, so two templates with the same code make Add throw.
                base.Add(m.CodeModele, m);
            }
        }

        /// <summary>
        /// Initialise une instance de <see cref="BaseModeleEditionDictionary{TModele}"/>
        /// This is the deserialization constructor.
        /// </summary>
        protected BaseModeleEditionDictionary(SerializationInfo info, StreamingContext context)
            : base(info, context)
        { }

        #region ISerializable members

        /// <summary>
        /// Populates a <see cref="System.Runtime.Serialization.SerializationInfo"/>
        /// with the data needed to serialize the target object.
        /// </summary>
        /// <param name="info">The <see cref="System.Runtime.Serialization.SerializationInfo"/>
        /// to populate with data.</param>
        /// <param name="context">The destination (see <see cref="System.Runtime.Serialization.StreamingContext"/>) for this serialization.</param>
        [System.Security.SecurityCritical()]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        #endregion
    }
    #endregion BaseModeleEditionDictionary<TModele>
}
