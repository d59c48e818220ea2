using System;
using System.Collections;
using System.ComponentModel;
using GallaTor.DesignByContract;
using GallaTor.Extensions;
using GallaTor.Objets.Core.Exceptions;
using GallaTor.Data;

namespace GallaTor.Objets.Core
{
    public partial class BaseEntity
    {
        #region Properties

        /// <summary>
        /// Indique si cet élément est sélectionné.
        /// </summary>
        public Boolean Selected
        {
            get
            {
                return _selected;
            }
            set
            {
                // Change events fire only on an actual change: property changing, then the field
                // update, then property changed, then SelectedChanged last.
                if (_selected != value)
                {
                    OnPropertyChanging("Selected");
                    _selected = value;
                    OnPropertyChanged("Selected");

                    OnSelectedChanged(EventArgs.Empty);
                }
            }
        }


        /// <summary>
        /// Si besoin, permet de différencier le Guid système de l'objet avec un Guid métier 
        /// à priori pour un utilisateur, le GUID Windows, le SID Windows, le Login/Nom, ... mais on doit toujours retourner un Guid
        /// </summary>
        [Browsable(false)]
        public String ObjectId
        {
            get
            {
                return _objectId;
            }

        }
        /// <summary>
        /// Type complet de l'objet suivi de son identifiant
        /// </summary>
        [Browsable(false)]
        public String LibelleObjectTypeAndId
        {
            get
            {
                return this.GetType().FullName + " {" + _objectId + "}";
            }
        }

        /// <summary>
        /// Utilisé pour Remplacer l'ID de l'objet par le nouveau récupéré via la BD
        /// </summary>
        /// <param name="id"></param>
        internal void ReplaceObjectId(Guid id)
        {
            // Lets the database identity replace the Guid generated at construction, so the id can
            // change after creation.
            _objectId = id.ToString();

        }

        [Browsable(false)]
        public Object Parent
        {
            get
            {
                return _parent;
            }
            set
            {
                OnPropertyChanging("Parent");

                // C'est la meilleure solution : on cherche à transtyper comme une IList,
                // si c'est impossible (InvalidCastException), on vide la valeur de la prop Parent à null
                try
                {
                    // A value that is not an IList, including a non-list object, sets the parent
                    // to null instead of throwing. Change events still fire in either case.
                    _parent = (IList)value;
                }
                catch (InvalidCastException)
                {
                    _parent = null;
                }

                OnPropertyChanged("Parent");
            }
        }

        public String EntiteMetier
        {
            get
            {
                // The type and identity come from the abstract members, joined with one space
                // using invariant formatting.
                return "{0} {1}".ToFormatInvariant(this.TypeEntiteMetier, this.IdentiteEntiteMetier);
            }
        }


        /// <summary>
        /// Any object stored here is serialized with the entity, so it has to be supported by
        /// WriteObject.
        /// </summary>
        public Object Tag { get; set; }


        public String TagType
        {
            get
            {
                if (this.Tag != null)
                {
                    return this.Tag.GetType().FullName;
                }
                else
                {
                    return String.Empty;
                }
            }
        }

        #endregion Properties
    }
}
