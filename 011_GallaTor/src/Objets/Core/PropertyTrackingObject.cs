using System;
using System.ComponentModel;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Classe de base qui notifie les changements de ses propriétés (avant et après).
    /// </summary>
    public abstract class PropertyTrackingObject : INotifyPropertyChanging, INotifyPropertyChanged
    {
        public event PropertyChangingEventHandler PropertyChanging;

        public event PropertyChangedEventHandler PropertyChanged;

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
