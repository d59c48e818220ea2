using System;
using System.Collections;
using System.ComponentModel;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.Serialization;
using System.Security;
using System.Security.Principal;
using System.Threading;
using System.Xml.Serialization;
using GallaTor.DesignByContract;
using GallaTor.Extensions;
using GallaTor.FastSerializer;
using GallaTor.Objets.Core.Exceptions;
using GallaTor.Objets.Security;

namespace GallaTor.Objets.Core
{
    [Serializable]
    public abstract partial class BaseEntity: SerializablePropertyTrackingObject, IEntity, IComparer, IEditableObject, IApplicationSecurity
    {
        [NonSerialized]
        private IList _parent;
        /// <summary>
        /// Edit state for IEditableObject. The parent list is not serialized, so after
        /// deserialization CancelEdit cannot remove a new item from its list.
        /// </summary>
        private Boolean _inTransaction;
        private Boolean _isNew;
        private Boolean _selected;
        private String _objectId;

        #region constructeur par desérialisation

        // --- IL FAUT TOUJOURS SUPPRIMER LE [Serializable] sur la classe dérivée
        // --- et le constructeur de désérialisation
        // --- Il est hérité par la classe dérivée
        protected BaseEntity(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        // --- IL FAUT TOUJOURS SUPPRIMER LE [Serializable] sur la classe dérivée
        // --- et le constructeur de désérialisation
        // --- Il est hérité par la classe dérivée
        [SecurityCritical]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        #endregion constructeur par desérialisation

        #region Sérialisation - Désérialisation

        protected override void InternalSerializeOwnedData(SerializationWriter writer, object context)
        {
            if (writer == null)
            {
                throw new ArgumentNullException("writer");
            }

            // --- Toujours appeler la classe de base WriteOwnerData
            base.InternalSerializeOwnedData(writer, context);

            // -- Enfin écrire les membres de cette classe en dernier
            writer.Write(_inTransaction);
            writer.Write(_isNew);
            writer.Write(_selected);
            writer.WriteOptimized(_objectId);

            // The tag goes last, after the flags, and is read back last in the same position.
            writer.WriteObject((object)this.Tag);
        }

        protected override void InternalDeserializeOwnedData(SerializationReader reader, object context)
        {
            if (reader == null)
            {
                throw new ArgumentNullException("reader");
            }

            // -- Les variables membres doivent être lues dans le même ordre
            // que dans la fonction InternalSerializeOwnedData

            // --- Appeler la méthode de la classe de base
            base.InternalDeserializeOwnedData(reader, context);

            // -- lire les variables membres de cette classe      
            _inTransaction = reader.ReadBoolean();
            _isNew = reader.ReadBoolean();
            _selected = reader.ReadBoolean();
            _objectId = reader.ReadOptimizedString();

            this.Tag = reader.ReadObject();
        }

        #endregion Sérialisation - Désérialisation

        #region Constructeurs

        protected BaseEntity()
        {
            // A new entity counts as new and selected until an EndEdit or CancelEdit. Each
            // instance gets a unique id from a fresh Guid.
            _isNew = true;
            _selected = true;
            _objectId = Guid.NewGuid().ToString();
        }

        #endregion Constructeur

        #region IComparer Members

        /// <summary>
        /// This only tests equality and never orders values: null sorts first, equal values give 0,
        /// and any two unequal non-null values give 1. It is therefore not suitable for sorting.
        /// </summary>
        public int Compare(Object x, Object y)
        {
            int result;

            // -- Series des cas
            if ((x == null) && (y == null))
            {
                result = 0;
            }
            else if ((x == null) && (y != null))
            {
                result = -1;
            }
            else if ((x != null) && (y == null))
            {
                result = 1;
            }
            else if (x == y)
            {
                result = 0;
            }
            else
            {
                result = (x != null && Object.Equals(x, y)) ? 0 : 1;
            }
            
            return result;
        }

        #endregion

        #region Protected

        protected Boolean EditTransactionActive
        {
            get
            {
                return _inTransaction;
            }
        }

        /// <summary>
        /// Indique si le BaseEntity a été créé en tant que nouveau element
        /// </summary>
        protected Boolean EditEstNouveau
        {
            get
            {
                return _isNew;
            }
        }

        #endregion Protected

        #region IEntity Members

        public abstract String TypeEntiteMetier
        {
            get;
        }

        public abstract String IdentiteEntiteMetier
        {
            get;
        }

        #endregion

        #region IEditableObject Members

        public virtual void BeginEdit()
        {
            if (!this._inTransaction)
            {
                _inTransaction = true;
            }
        }

        /// <summary>
        /// Cancelling the edit of a new entity removes it from its hosting list. Clearing _isNew
        /// first means a second cancel does not try to remove it again.
        /// </summary>
        public virtual void CancelEdit()
        {
            _inTransaction = false;

            // Si cet entity est nouveau dans le contexte de l'édition,
            // on l'enlève de la liste qui l'héberge
            if (_isNew)
            {
                _isNew = false;

                if (_parent != null)
                {
                    _parent.Remove(this);
                }
            }
        }

        /// <summary>
        /// Confirme les modifications éventuellement apportées à l'objet depuis le précédent appel à IEditableObject.BeginEdit
        /// </summary>
        public virtual void EndEdit()
        {
            _inTransaction = false;
            _isNew = false;
        }

        #endregion IEditableObject Members

        #region Implémentation de l'interface IApplicationSecurity

        #region Propriétés

        /// <summary>
        /// Fonction d'interrogation d'un droit d'accès pour une action de l'application
        /// à partir de l'identifiant du droit et du Type d'autorisation
        /// </summary>
        /// <param name="idTypeDroit">Identifiant du droit</param>
        /// <param name="typeAutorisation">Type d'autorisation</param>
        /// <returns>Renvoi True si l'action est autorisée</returns>
        public Boolean IsGranted(string idTypeDroit, TypeAutorisation typeAutorisation)
        {

            // With no application user on the thread, every right is refused.
            if (CurrentUser == null)
            {
                return false;
            }
            else
            {
                return CurrentUser.IsGranted(idTypeDroit, typeAutorisation);
            }
        }

        /// <summary>
        /// Renvoi l'objet BaseUser associé au Thread courant.
        /// </summary>
        public BaseUser CurrentUser
        {
            get
            {
                // Returns null whenever the thread principal's identity is not a BaseUser.
                IPrincipal currentPrincipal = Thread.CurrentPrincipal;

                return currentPrincipal.Identity as GallaTor.Objets.Security.BaseUser;
            }
        }
        #endregion Propriétés

        #endregion Implémentation de l'interface IApplicationSecurity
    }
}
