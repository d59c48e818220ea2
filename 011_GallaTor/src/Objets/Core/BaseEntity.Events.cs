using System;
using GallaTor.DesignByContract;

namespace GallaTor.Objets.Core
{
    public partial class BaseEntity
    {
        #region Fields

        /// <summary>
        /// Evénement "Selected changed"
        /// </summary>
        public event EventHandler SelectedChanged;

        #endregion Fields

        #region Methods

        #region OnXXXX Methods

        /// <summary>
        /// Fonction de déclenchement de l'evt 'Selected changed'
        /// </summary>
        /// <param name="e"></param>
        protected virtual void OnSelectedChanged(EventArgs e)
        {
            // The handler is copied to a local first so that an unsubscribe between the null check
            // and the call cannot cause a null invocation.
            var handler = this.SelectedChanged;

            if (handler != null)
            {
                handler(this, e);
            }
        }

        #endregion OnXXXX Methods

        #endregion Methods
    }
}
