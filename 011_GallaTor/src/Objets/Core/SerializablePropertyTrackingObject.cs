using System;
using System.ComponentModel;
using System.Runtime.Serialization;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Objet sérialisable (voir <see cref="SerializableObject"/>) qui notifie les changements de ses propriétés,
    /// comme <see cref="PropertyTrackingObject"/>.
    /// </summary>
    [Serializable]
    public abstract class SerializablePropertyTrackingObject : SerializableObject, INotifyPropertyChanging, INotifyPropertyChanged
    {
        [field: NonSerialized]
        public event PropertyChangingEventHandler PropertyChanging;

        [field: NonSerialized]
        public event PropertyChangedEventHandler PropertyChanged;

        protected SerializablePropertyTrackingObject()
        {
        }

        protected SerializablePropertyTrackingObject(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// A appeler avant de modifier une ou plusieurs propriétés.
        /// </summary>
        protected void OnPropertyChanging(params string[] propNames)
        {
            foreach (string propName in propNames)
            {
                BeforePropertyChanging(propName);
                PropertyChanging?.Invoke(this, new PropertyChangingEventArgs(propName));
            }
        }

        /// <summary>
        /// A appeler après avoir modifié une ou plusieurs propriétés.
        /// </summary>
        protected void OnPropertyChanged(params string[] propNames)
        {
            foreach (string propName in propNames)
            {
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propName));
                AfterPropertyChanged(propName);
            }
        }

        protected virtual void BeforePropertyChanging(string propName)
        {
        }

        protected virtual void AfterPropertyChanged(string propName)
        {
        }
    }
}
