using System;
using System.Security;

namespace GallaTor.Model
{
    /// <summary>
    /// La couche d'application correspondant aux données Complementaire du domain
    /// </summary>
    /// <remarks></remarks>
    [Obsolete("Cette classe est obsolète et elle va être retirée dans une prochaine version")]
    public abstract class PocoBase : System.ICloneable
    {
        /// <summary>
        /// Constructeur à faire pour l'héritage
        /// </summary>
        /// <remarks></remarks>
        protected PocoBase():base()
        {
        }

        /// <summary>
        /// Effectue un clone de l'objet présent
        /// </summary>
        /// <returns></returns>
        /// <remarks></remarks>
        public object Clone()
        {
            // Shallow copy: reference fields are shared between the original and the clone, and
            // value and string fields are copied.
            return this.MemberwiseClone();
        }
    }
}
