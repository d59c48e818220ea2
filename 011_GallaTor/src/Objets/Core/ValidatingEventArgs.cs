using System;

namespace GallaTor.Objets.Core
{
    /// <summary>
    /// Lève un évènement Validating
    /// </summary>
    /// <threadsafety static="false" instance="false" />
    public sealed class ValidatingEventArgs : EventArgs
    {

        /// <summary>
        /// Initialise la valeur par défaut
        /// </summary>
        /// <remarks></remarks>
        public ValidatingEventArgs()
        {
            // Defaults to success, so a handler only has to act to reject.
            this.Validated = true;
        }

        /// <summary>
        /// True si la validation a réussi
        /// </summary>
        /// <value></value>
        /// <returns></returns>
        /// <remarks></remarks>
        public bool Validated { get; set; }
    }
}
